using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    // Module commands: a message is the command letter followed by its arguments (numbers big
    // endian); the reply echoes the letter, followed by its data. An error reply is 'F' and the
    // error code (0x80: no error). A chip is addressed by chip id, serial number and read unit.
    public partial class Bll4
    {
        private ApplicationVersionInfo _applicationVersionInfo;
        private ChipIdCollection _enabledChipIds = new ChipIdCollection();
        private string _serialNumber = String.Empty;

        /// <summary>The message channel to the module.</summary>
        protected IBll4MessageCommunication MsgCommunication
        {
            get { return _msgComm; }
        }

        /// <summary>Lock object shared with the device that owns the channel.</summary>
        protected object Synchronizer
        {
            get { return _synchronizer; }
        }

        /// <summary>Command letters of the module.</summary>
        internal static class Command
        {
            public const byte Error = (byte)'F';
            public const byte GetId = (byte)'i';
            public const byte GetStatusInfo = (byte)'s';
            public const byte GetSetupParam = (byte)'g';
            public const byte Read = (byte)'r';
            public const byte ReadDirectory = (byte)'d';
            public const byte ReadLayer = (byte)'e';
            public const byte CreateLayer = (byte)'n';
            public const byte WriteLayer = (byte)'w';
            public const byte DeleteLayer = (byte)'k';
            public const byte ReadFreeSpaceDirectory = (byte)'h';
            public const byte ReadFreeSpaceLayer = (byte)'j';
            public const byte CreateFreeSpaceLayer = (byte)'m';
            public const byte WriteFreeSpaceLayer = (byte)'o';
            public const byte DeleteFreeSpaceLayer = (byte)'q';
            public const byte SpecifyChipIds = (byte)'z';
            public const byte SetPermissionTable = (byte)'P';
            public const byte GetConfigRecords = (byte)'G';
            public const byte SetConfigRecords = (byte)'R';
            public const byte SendIsoCommand = (byte)'b';
            public const byte ReadTransactionCounter = (byte)'C';
            public const byte ReadOnlineId = (byte)'O';
            public const byte GetNewVersion = 10;
            public const byte PrintSpecificCommandGroup = 0xFE;
            public const byte NoError = 0x80;
        }

        private const int CommandTimeout = 3000;

        /// <summary>Sends the message and returns the checked reply (after the echoed letter).</summary>
        private Bll4Reader Execute(Bll4Writer message)
        {
            byte[] msg = message.ToArray();
            byte[] response;
            lock (Synchronizer)
            {
                response = MsgCommunication.SendMessage(msg, msg.Length, CommandTimeout);
            }
            CheckResponse(response);
            if (response[0] != msg[0])
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            return new Bll4Reader(response, 1);
        }

        private static Bll4Writer Chip(byte command, uint chipId, ulong serialNumber, ReadUnit readUnit)
        {
            return new Bll4Writer(command).U32(chipId).U64(serialNumber).U8((int)readUnit);
        }

        private static T ReadChip<T>(Bll4Reader reader, T chip) where T : ChipData
        {
            chip.ChipId = reader.U32();
            chip.SerialNumber = reader.U64();
            chip.ReadUnit = (ReadUnit)reader.U8();
            chip.ChipFlagsVersion = reader.U8();
            chip.ChipFlagsBytes = reader.Bytes(reader.U8());
            return chip;
        }

        private static void CopyChip(ChipData source, ChipData target)
        {
            target.ChipId = source.ChipId;
            target.SerialNumber = source.SerialNumber;
            target.ReadUnit = source.ReadUnit;
            target.ChipFlagsVersion = source.ChipFlagsVersion;
            target.ChipFlagsBytes = source.ChipFlagsBytes;
        }

        #region version information

        public virtual ApplicationVersionInfo ApplicationVersionInfo
        {
            get { return _applicationVersionInfo; }
        }

        public BootloaderVersionInfo BootloaderVersionInfo { get; set; }

        public ScriptPackageVersionInfo ScriptPackageVersionInfo { get; set; }

        /// <summary>Serial number of the module, empty until version information is applied.</summary>
        public string SerialNumber
        {
            get { return _serialNumber; }
        }

        public void ApplyVersionInformation(ApplicationVersionInfo applVersionInfo)
        {
            if (applVersionInfo == null)
                throw new ArgumentNullException("applVersionInfo");
            _applicationVersionInfo = applVersionInfo;
            _serialNumber = applVersionInfo.SerialNumber ?? String.Empty;
        }

        public string DeviceType { get; private set; }
        public string BoardId { get; private set; }
        public Version Version { get; private set; }
        public DateTime VersionDate { get; private set; }
        public string VersionString { get; private set; }
        public DeviceTypeInformation TypeInformation { get; private set; }
        public bool BootKernel { get; private set; }

        /// <summary>Makes the module's version data public.</summary>
        public void ApplyVersionInformation(string deviceTypeName, string deviceBoardId, string deviceSerialNumber, Version firmwareVersion,
            DateTime firmwareVersionDate, string versionString, DeviceTypeInformation typeInformation, bool bootKernel)
        {
            DeviceType = deviceTypeName;
            BoardId = deviceBoardId;
            _serialNumber = deviceSerialNumber ?? String.Empty;
            Version = firmwareVersion;
            VersionDate = firmwareVersionDate;
            VersionString = versionString;
            TypeInformation = typeInformation;
            BootKernel = bootKernel;
        }

        public void ResetVersionInformation()
        {
            DeviceType = null;
            BoardId = null;
            _serialNumber = String.Empty;
            Version = null;
            VersionDate = DateTime.MinValue;
            VersionString = null;
            TypeInformation = null;
            BootKernel = false;
        }

        public void ResetApplicationVersionInfo()
        {
            _applicationVersionInfo = null;
        }

        #endregion

        #region chip id whitelist, permission table, configuration records

        /// <summary>The chip ids last sent to the module.</summary>
        public ChipIdCollection EnabledChipIds
        {
            get { return _enabledChipIds; }
        }

        public void ClearChipIds()
        {
            SpecifyChipIds(new ChipIdCollection());
        }

        public void SpecifyChipIds(params int[] chipIds)
        {
            ChipIdCollection ids = new ChipIdCollection();
            foreach (int chipId in chipIds)
                ids.Add((ChipId)(uint)chipId);
            SpecifyChipIds(ids);
        }

        public void SpecifyChipIds(ChipIdCollection chipIds)
        {
            if (chipIds == null)
                throw new ArgumentNullException("chipIds");
            Bll4Writer message = new Bll4Writer(Command.SpecifyChipIds).U8(chipIds.Count);
            foreach (ChipId chipId in chipIds)
                message.U32(chipId);
            Execute(message);
            _enabledChipIds = new ChipIdCollection();
            foreach (ChipId chipId in chipIds)
                _enabledChipIds.Add(chipId);
        }

        public void ClearPermissionTable()
        {
            SetPermissionTable(new Bll4PermissionTable(), true);
        }

        public void SetPermissionTable(Bll4PermissionTable table)
        {
            SetPermissionTable(table, false);
        }

        public void SetPermissionTable(Bll4PermissionTable table, bool apply)
        {
            if (table == null)
                throw new ArgumentNullException("table");
            Bll4Writer message = new Bll4Writer(Command.SetPermissionTable).U8(apply ? 1 : 0).U8(table.Entries.Count);
            foreach (byte[] entry in table.Entries)
                message.U8(entry.Length).Bytes(entry);
            Execute(message);
        }

        public void ClearConfigRecords()
        {
            SetConfigRecords();
        }

        public void SetConfigRecords(params Bll4ConfigRecord[] configRecords)
        {
            if (configRecords == null)
                throw new ArgumentNullException("configRecords");
            Bll4Writer message = new Bll4Writer(Command.SetConfigRecords).U8(configRecords.Length);
            foreach (Bll4ConfigRecord record in configRecords)
                message.U8(record.Data.Length).Bytes(record.Data);
            Execute(message);
        }

        public Bll4ConfigRecord[] GetConfigRecords()
        {
            Bll4Reader reply = Execute(new Bll4Writer(Command.GetConfigRecords));
            Bll4ConfigRecord[] records = new Bll4ConfigRecord[reply.U8()];
            for (int i = 0; i < records.Length; i++)
                records[i] = new Bll4ConfigRecord(reply.Bytes(reply.U8()));
            return records;
        }

        /// <summary>The configuration records of the device's module as a list.</summary>
        public static List<Bll4ConfigRecord> GetConfigRecordsFromBll4Device(Bll4 bll4Device)
        {
            if (bll4Device == null)
                throw new ArgumentNullException("bll4Device");
            return new List<Bll4ConfigRecord>(bll4Device.GetConfigRecords());
        }

        /// <summary>Replaces the configuration records of the device's module.</summary>
        public static void SetConfigRecordsToBll4Device(Bll4 bll4Device, List<Bll4ConfigRecord> configRecords)
        {
            if (bll4Device == null)
                throw new ArgumentNullException("bll4Device");
            if (configRecords == null)
                throw new ArgumentNullException("configRecords");
            bll4Device.SetConfigRecords(configRecords.ToArray());
        }

        /// <summary>
        /// The permission table for an access system; no access system has an empty table (a
        /// table given in the configuration is taken from there by the caller).
        /// </summary>
        public static Bll4PermissionTable CreatePermissionTable(AccessSystemConfig accessSystemConfig)
        {
            return new Bll4PermissionTable();
        }

        #endregion

        #region module commands

        /// <summary>Throws when the module's response reports an error.</summary>
        public virtual void CheckResponse(byte[] response)
        {
            if (response == null || response.Length == 0)
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            if (response[0] == Command.Error && response.Length >= 2 && response[1] != Command.NoError)
                throw new Bll4DeviceException((Bll4ErrorCode)response[1]);
        }

        public uint GetId()
        {
            return Execute(new Bll4Writer(Command.GetId)).U32();
        }

        public string GetStatusInfo()
        {
            return Execute(new Bll4Writer(Command.GetStatusInfo)).Ascii();
        }

        public int GetSetupParam(int parameter)
        {
            return (int)Execute(new Bll4Writer(Command.GetSetupParam).U8(parameter)).U32();
        }

        /// <summary>Waits until the module answers, at most <paramref name="timeout"/> ms.</summary>
        public void WaitUntilReady(int timeout)
        {
            DateTime start = DateTime.Now;
            while (true)
            {
                try
                {
                    GetId();
                    return;
                }
                catch (DeviceException)
                {
                    if ((DateTime.Now - start).TotalMilliseconds >= timeout)
                        throw;
                    System.Threading.Thread.Sleep(100);
                }
            }
        }

        public virtual bool IsDataCarrierPresent(ReadUnit readUnit)
        {
            return Read(readUnit, ReadFlags.SerialNumberOnly).Count > 0;
        }

        public PhysicalCardDataCollection Read(ReadUnit readUnit, ReadFlags readFlags)
        {
            Bll4Reader reply = Execute(new Bll4Writer(Command.Read).U8((int)readUnit).U8((int)readFlags));
            PhysicalCardDataCollection result = new PhysicalCardDataCollection();
            for (int count = reply.U8(); count > 0; count--)
                result.Add(ReadChip(reply, new Directory(0, 0, readUnit)));
            return result;
        }

        public byte[] SendIsoCommand(byte[] isoCommand)
        {
            if (isoCommand == null)
                throw new ArgumentNullException("isoCommand");
            return Execute(new Bll4Writer(Command.SendIsoCommand).Bytes(isoCommand)).Rest();
        }

        public TransactionCounter ReadTransactionCounter(ReadUnit readUnit)
        {
            return ReadChip(Execute(new Bll4Writer(Command.ReadTransactionCounter).U8((int)readUnit)), new TransactionCounter());
        }

        public OnlineId ReadOnlineId(ReadUnit readUnit, OnlineIdReadFlags options)
        {
            return ReadChip(Execute(new Bll4Writer(Command.ReadOnlineId).U8((int)readUnit).U8((int)options)), new OnlineId());
        }

        public List<Directory> ReadDirectories(ReadUnit readUnit, ReadFlags readFlags)
        {
            List<Directory> directories = new List<Directory>();
            directories.Add(ReadDirectory(readUnit, readFlags));
            return directories;
        }

        public Directory ReadDirectory(ReadUnit readUnit, ReadFlags readFlags)
        {
            Bll4Reader reply = Execute(new Bll4Writer(Command.ReadDirectory).U8((int)readUnit).U8((int)readFlags));
            Directory directory = ReadChip(reply, new Directory(0, 0, readUnit));
            for (int count = reply.U8(); count > 0; count--)
            {
                DirectoryEntry entry = new DirectoryEntry();
                entry.LayerNumber = reply.U8();
                entry.ApplicationNumber = reply.U16();
                entry.CompanyNumber = reply.U16();
                directory.DirectoryEntries.Add(entry);
            }
            return directory;
        }

        public Layer ReadLayer(Directory directory, byte layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Bll4Reader reply = Execute(Chip(Command.ReadLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(layerNumber));
            Layer layer = new Layer();
            CopyChip(directory, layer);
            layer.LayerNumber = reply.U8();
            layer.ApplicationNumber = reply.U16();
            layer.CompanyNumber = reply.U16();
            System.Collections.BitArray fixedBits = reply.Bits();
            layer.LevelData = new LayerData(fixedBits, reply.Bits());
            return layer;
        }

        public PhysicalCardDataCollection ReadTorvoZo(ReadUnit readUnit, ReadFlags readFlags)
        {
            return ReadLayers(ReadDirectory(readUnit, readFlags));
        }

        /// <summary>The directory and then each of its layers.</summary>
        private PhysicalCardDataCollection ReadLayers(Directory directory)
        {
            PhysicalCardDataCollection result = new PhysicalCardDataCollection();
            result.Add(directory);
            foreach (DirectoryEntry entry in directory.DirectoryEntries)
                result.Add(ReadLayer(directory, (byte)entry.LayerNumber));
            return result;
        }

        /// <summary>Reads again the chip the given card data came from.</summary>
        public PhysicalCardDataCollection ReadTorvoZo(PhysicalCardDataCollection cardDatas)
        {
            if (cardDatas == null)
                throw new ArgumentNullException("cardDatas");
            Directory directory = PhysicalCardDataUtils.CardDataListExtractBll4Directory(cardDatas);
            if (directory == null)
                return cardDatas;
            return ReadTorvoZo(directory.ReadUnit, ReadFlags.ChipFlags);
        }

        public PhysicalCardDataCollection ReadFreeSpace(uint chipId, ulong serialNumber, ReadUnit readUnit)
        {
            FreeSpaceDirectory directory = ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
            PhysicalCardDataCollection result = new PhysicalCardDataCollection();
            foreach (FreeSpaceDirectoryEntry entry in directory.DirectoryEntries)
                result.Add(ReadFreeSpaceLayer(directory, entry));
            return result;
        }

        /// <summary>Adds the free-space layers of the chip the given card data came from.</summary>
        public PhysicalCardDataCollection ReadFreeSpace(PhysicalCardDataCollection cardDatas)
        {
            if (cardDatas == null)
                throw new ArgumentNullException("cardDatas");
            foreach (PhysicalCardData cardData in cardDatas)
            {
                ChipData chip = cardData as ChipData;
                if (chip != null)
                    return ReadFreeSpace(chip.ChipId, chip.SerialNumber, chip.ReadUnit);
            }
            return cardDatas;
        }

        public FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, ReadUnit readUnit)
        {
            Bll4Reader reply = Execute(Chip(Command.ReadFreeSpaceDirectory, chipId, serialNumber, readUnit));
            FreeSpaceDirectory directory = new FreeSpaceDirectory(chipId, serialNumber, readUnit);
            for (int count = reply.U8(); count > 0; count--)
            {
                FreeSpaceDirectoryEntry entry = new FreeSpaceDirectoryEntry();
                entry.LayerNumber = reply.U8();
                entry.DirectoryFlags = (byte)reply.U8();
                entry.ExpirationDate = reply.Date();
                directory.DirectoryEntries.Add(entry);
            }
            return directory;
        }

        public FreeSpaceLayer ReadFreeSpaceLayer(FreeSpaceDirectory directory, FreeSpaceDirectoryEntry directoryEntry)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Bll4Reader reply = Execute(Chip(Command.ReadFreeSpaceLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(directoryEntry.LayerNumber));
            FreeSpaceLayer layer = new FreeSpaceLayer();
            CopyChip(directory, layer);
            layer.LayerNumber = reply.U8();
            layer.ErrorCode = reply.U8();
            layer.LayerFlags = (byte)reply.U8();
            layer.DirectoryFlags = (byte)reply.U8();
            layer.ExpirationDate = reply.Date();
            layer.LevelHeaderData = reply.Bytes(reply.U8());
            layer.LevelData = reply.Bytes(reply.U16());
            return layer;
        }

        public int CreateLayer(Directory directory, int applicationNumber, int companyNumber, LayerData layerData, WriteFlags writeFlags)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Bll4Writer message = Chip(Command.CreateLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8((int)writeFlags)
                .U16(applicationNumber).U16(companyNumber).Bits(layerData.FixedBits).Bits(layerData.VariableBits);
            return Execute(message).U8();
        }

        public int CreateLayer(FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Bll4Writer message = Chip(Command.CreateFreeSpaceLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(directoryFlags)
                .Date(expirationDate).U16(layerData.Length).Bytes(layerData);
            return Execute(message).U8();
        }

        public void WriteLayer(Directory directory, int layerNumber, int applicationNumber, int companyNumber, LayerData layerData, WriteFlags writeFlags)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Execute(Chip(Command.WriteLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8((int)writeFlags).U8(layerNumber)
                .U16(applicationNumber).U16(companyNumber).Bits(layerData.FixedBits).Bits(layerData.VariableBits));
        }

        public void WriteLayer(FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Execute(Chip(Command.WriteFreeSpaceLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(directoryFlags).U8(layerNumber)
                .Date(expirationDate).U16(layerData.Length).Bytes(layerData));
        }

        public void DeleteLayer(FreeSpaceDirectory directory, int layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Execute(Chip(Command.DeleteFreeSpaceLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(layerNumber));
        }

        public virtual void DeleteLayer(Directory directory, int layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            Execute(Chip(Command.DeleteLayer, directory.ChipId, directory.SerialNumber, directory.ReadUnit).U8(layerNumber));
        }

        #endregion

        #region firmware files

        /// <summary>Prefix of the firmware file names of this module type.</summary>
        public virtual string CreateFirmwareFilePrefix(ExtendedVersionInfo extVersionInfo)
        {
            // A plain module has no firmware files of its own module type.
            return String.Empty;
        }

        /// <summary>
        /// The first update whose file name has the prefix and extension (ignoring case) and whose
        /// version equals the given one, or null.
        /// </summary>
        public virtual FirmwareUpdate FindExactFirmwareUpdate(Collection<FirmwareUpdate> fus, string filePrefix, string fileExtension, Version version)
        {
            foreach (FirmwareUpdate fu in fus)
            {
                if (fu.FileNameOnly.StartsWith(filePrefix, StringComparison.OrdinalIgnoreCase)
                    && fu.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase)
                    && fu.FileVersion == version)
                {
                    return fu;
                }
            }
            return null;
        }

        /// <summary>Firmware files of the module's bootloader, application and script package.</summary>
        public IList<VersionInfo> VersionInfo
        {
            get
            {
                List<VersionInfo> list = new List<VersionInfo>();
                if (BootloaderVersionInfo != null)
                    list.Add(new VersionInfo(BootloaderVersionInfo.DeviceType, "RFID", BootloaderVersionInfo.BoardId, "Boot",
                        BootloaderVersionInfo.FwVersion, CreateFirmwareFilePrefix(BootloaderVersionInfo), "b70"));
                if (ApplicationVersionInfo != null)
                    list.Add(new VersionInfo(ApplicationVersionInfo.DeviceType, "RFID", ApplicationVersionInfo.BoardId, "Appl",
                        ApplicationVersionInfo.FwVersion, CreateFirmwareFilePrefix(ApplicationVersionInfo), "o70"));
                if (ScriptPackageVersionInfo != null)
                    list.Add(new VersionInfo(ScriptPackageVersionInfo.DeviceType, "RFID", ScriptPackageVersionInfo.BoardId, "Script",
                        ScriptPackageVersionInfo.FwVersion, ScriptPackageVersionInfo.PackagePrefix, "p70"));
                return list;
            }
        }

        /// <summary>The bootloader version of the module, read from the module.</summary>
        public BootloaderVersionInfo CreateBootloaderVersionInfo(string deviceType, string serialNumber, DateTime changeDate)
        {
            // GetNewVersion (10) for the bootloader (2); the reply echoes both bytes.
            SioVersionInfo sio = new SioVersionInfo(Execute(new Bll4Writer(Command.GetNewVersion).U8(2)).Data);
            BootloaderVersionInfo bvi = new BootloaderVersionInfo();
            bvi.DeviceType = deviceType;
            bvi.BoardId = deviceType;
            bvi.SerialNumber = serialNumber;
            bvi.HwVersion = byte.Parse(sio.HWVersion, System.Globalization.CultureInfo.InvariantCulture);
            bvi.Release = bvi.HwVersion;
            bvi.Update = byte.Parse(sio.FWVersion.Substring(0, 2), System.Globalization.CultureInfo.InvariantCulture);
            bvi.Revision = byte.Parse(sio.FWVersion.Substring(2, 2), System.Globalization.CultureInfo.InvariantCulture);
            bvi.VersionDate = changeDate;
            bvi.VersionString = "V" + bvi.FwVersion.ToString();
            return bvi;
        }

        /// <summary>The script package version of the module, read from the module.</summary>
        public ScriptPackageVersionInfo CreateScriptPackageVersionInfo(string deviceType, string serialNumber, DateTime changeDate)
        {
            // Scripting (0x13) GetPackageId (0x49) in the print specific group (0xFE); the reply
            // echoes the three bytes, then the id: chip id prefix (6), release, update, revision
            // (two decimal digits each). No package: no id, and null is returned.
            Bll4Reader reply = Execute(new Bll4Writer(Command.PrintSpecificCommandGroup).U8(0x13).U8(0x49));
            if (reply.U8() != 0x13 || reply.U8() != 0x49)
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            string id = reply.Ascii();
            if (id.Length < 12)
                return null;
            ScriptPackageVersionInfo vi = new ScriptPackageVersionInfo();
            vi.DeviceType = deviceType;
            vi.BoardId = deviceType;
            vi.SerialNumber = serialNumber;
            vi.PackagePrefix = id.Substring(0, 6);
            vi.Release = byte.Parse(id.Substring(6, 2), System.Globalization.CultureInfo.InvariantCulture);
            vi.Update = byte.Parse(id.Substring(8, 2), System.Globalization.CultureInfo.InvariantCulture);
            vi.Revision = byte.Parse(id.Substring(10, 2), System.Globalization.CultureInfo.InvariantCulture);
            vi.VersionDate = changeDate;
            vi.VersionString = "V" + vi.FwVersion.ToString();
            return vi;
        }

        /// <summary>
        /// The updates to apply, in the order bootloader, application, script package, from the
        /// best candidate of each kind (null: none). Candidates of another module type than the
        /// installed application are left out. A new application needs its script package again,
        /// so the installed package version is added from <paramref name="allUpdates"/> when no
        /// newer package is given.
        /// </summary>
        public Collection<FirmwareUpdate> FilterFirmwareUpdatesSd80x(ApplicationVersionInfo avi, ScriptPackageVersionInfo spvi,
            FirmwareUpdate bootloaderUpdate, FirmwareUpdate applicationUpdate, FirmwareUpdate scriptPackageUpdate, Collection<FirmwareUpdate> allUpdates)
        {
            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();
            string prefix = avi != null ? CreateFirmwareFilePrefix(avi) : String.Empty;
            if (bootloaderUpdate != null && bootloaderUpdate.FileNameOnly.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                result.Add(bootloaderUpdate);
            if (applicationUpdate != null && applicationUpdate.FileNameOnly.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
            {
                result.Add(applicationUpdate);
                if (scriptPackageUpdate == null && spvi != null && allUpdates != null)
                    scriptPackageUpdate = FindExactFirmwareUpdate(allUpdates, spvi.PackagePrefix, "p70", spvi.FwVersion);
            }
            if (scriptPackageUpdate != null)
                result.Add(scriptPackageUpdate);
            return result;
        }

        /// <summary>Type information derived from the module's version string.</summary>
        internal virtual DeviceTypeInformation CreateTypeInformation(string bll4VersionString)
        {
            return new DeviceTypeInformation();
        }

        #endregion
    }
}
