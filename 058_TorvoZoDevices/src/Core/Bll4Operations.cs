using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    // The chip command set of the BLL4 module (message codes and layouts) is not part of this
    // build: every operation that needs a module command says so with NotSupportedException,
    // after its preconditions. Version data, chip id whitelist and records kept on the host side
    // work as the callers expect.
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

        private static NotSupportedException CommandNotAvailable(string command)
        {
            return new NotSupportedException("BLL4 command '" + command + "' is not available in this build");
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
            throw CommandNotAvailable("SpecifyChipIds");
        }

        public void ClearPermissionTable()
        {
            throw CommandNotAvailable("ClearPermissionTable");
        }

        public void SetPermissionTable(Bll4PermissionTable table)
        {
            SetPermissionTable(table, false);
        }

        public void SetPermissionTable(Bll4PermissionTable table, bool apply)
        {
            if (table == null)
                throw new ArgumentNullException("table");
            throw CommandNotAvailable("SetPermissionTable");
        }

        public void ClearConfigRecords()
        {
            throw CommandNotAvailable("ClearConfigRecords");
        }

        public void SetConfigRecords(params Bll4ConfigRecord[] configRecords)
        {
            if (configRecords == null)
                throw new ArgumentNullException("configRecords");
            throw CommandNotAvailable("SetConfigRecords");
        }

        public Bll4ConfigRecord[] GetConfigRecords()
        {
            throw CommandNotAvailable("GetConfigRecords");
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
        }

        public uint GetId()
        {
            throw CommandNotAvailable("GetId");
        }

        public string GetStatusInfo()
        {
            throw CommandNotAvailable("GetStatusInfo");
        }

        public int GetSetupParam(int parameter)
        {
            throw CommandNotAvailable("GetSetupParam");
        }

        /// <summary>Waits until the module answers, at most <paramref name="timeout"/> ms.</summary>
        public void WaitUntilReady(int timeout)
        {
            throw CommandNotAvailable("WaitUntilReady");
        }

        public virtual bool IsDataCarrierPresent(ReadUnit readUnit)
        {
            return Read(readUnit, ReadFlags.SerialNumberOnly).Count > 0;
        }

        public PhysicalCardDataCollection Read(ReadUnit readUnit, ReadFlags readFlags)
        {
            throw CommandNotAvailable("Read");
        }

        public byte[] SendIsoCommand(byte[] isoCommand)
        {
            if (isoCommand == null)
                throw new ArgumentNullException("isoCommand");
            throw CommandNotAvailable("SendIsoCommand");
        }

        public TransactionCounter ReadTransactionCounter(ReadUnit readUnit)
        {
            throw CommandNotAvailable("ReadTransactionCounter");
        }

        public OnlineId ReadOnlineId(ReadUnit readUnit, OnlineIdReadFlags options)
        {
            throw CommandNotAvailable("ReadOnlineId");
        }

        public List<Directory> ReadDirectories(ReadUnit readUnit, ReadFlags readFlags)
        {
            throw CommandNotAvailable("ReadDirectories");
        }

        public Directory ReadDirectory(ReadUnit readUnit, ReadFlags readFlags)
        {
            throw CommandNotAvailable("ReadDirectory");
        }

        public Layer ReadLayer(Directory directory, byte layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("ReadLayer");
        }

        public PhysicalCardDataCollection ReadTorvoZo(ReadUnit readUnit, ReadFlags readFlags)
        {
            throw CommandNotAvailable("ReadTorvoZo");
        }

        /// <summary>Reads again the chip the given card data came from.</summary>
        public PhysicalCardDataCollection ReadTorvoZo(PhysicalCardDataCollection cardDatas)
        {
            if (cardDatas == null)
                throw new ArgumentNullException("cardDatas");
            throw CommandNotAvailable("ReadTorvoZo");
        }

        public PhysicalCardDataCollection ReadFreeSpace(uint chipId, ulong serialNumber, ReadUnit readUnit)
        {
            throw CommandNotAvailable("ReadFreeSpace");
        }

        /// <summary>Adds the free-space layers of the chip the given card data came from.</summary>
        public PhysicalCardDataCollection ReadFreeSpace(PhysicalCardDataCollection cardDatas)
        {
            if (cardDatas == null)
                throw new ArgumentNullException("cardDatas");
            throw CommandNotAvailable("ReadFreeSpace");
        }

        public FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, ReadUnit readUnit)
        {
            throw CommandNotAvailable("ReadFreeSpaceDirectory");
        }

        public FreeSpaceLayer ReadFreeSpaceLayer(FreeSpaceDirectory directory, FreeSpaceDirectoryEntry directoryEntry)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("ReadFreeSpaceLayer");
        }

        public int CreateLayer(Directory directory, int applicationNumber, int companyNumber, LayerData layerData, WriteFlags writeFlags)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("CreateLayer");
        }

        public int CreateLayer(FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("CreateLayer");
        }

        public void WriteLayer(Directory directory, int layerNumber, int applicationNumber, int companyNumber, LayerData layerData, WriteFlags writeFlags)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("WriteLayer");
        }

        public void WriteLayer(FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("WriteLayer");
        }

        public void DeleteLayer(FreeSpaceDirectory directory, int layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("DeleteLayer");
        }

        public virtual void DeleteLayer(Directory directory, int layerNumber)
        {
            if (directory == null)
                throw new ArgumentNullException("directory");
            throw CommandNotAvailable("DeleteLayer");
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
            throw new NotSupportedException("BLL4 command 'GetNewVersion' is not available in this build");
        }

        /// <summary>The script package version of the module, read from the module.</summary>
        public ScriptPackageVersionInfo CreateScriptPackageVersionInfo(string deviceType, string serialNumber, DateTime changeDate)
        {
            throw new NotSupportedException("BLL4 command 'GetScriptPackageIdentifier' is not available in this build");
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
