/*
 * Adapts a key-detector device to the ClientDevice framework by passing each public call through
 * to a KeyDetectorDuoDeviceSO service object. The service object is created by
 * CreateServiceObject, checked and subscribed to in OnDeviceAttach, and unsubscribed from in
 * OnDeviceDetach; the private SO property then casts the attached service object for every
 * forwarded call. Calls that act on the hardware or change its state (reading, writing, sound,
 * light, firmware update, permission tables, chip ids, layers, ports) first call CheckClaimed,
 * while identity, version and firmware-file queries call CheckInitialized, and firmware searches
 * also call CheckOnline. Ticket-detected and data-carrier-read events coming from the service
 * object are raised again with this device as the sender.
 */
using System;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Security.Permissions;
using TorvoZo.Communications;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    // ===============================================================================

    public class KeyDetectorDuoDevice : ClientDevice, IKeyDetectorDuoDevice
    {
        #region Construction and Destruction

        /// <summary>
        /// The parameterless constructor sets no configuration itself; the base class can obtain
        /// one through CreateDefaultConfig.
        /// </summary>
        public KeyDetectorDuoDevice()
        {
        }

        /// <summary>
        /// Takes the configuration and copies its Name to the device; a null config is rejected
        /// before any state is set.
        /// </summary>
        public KeyDetectorDuoDevice(KeyDetectorDuoConfig config)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config");
            }

            Configuration = config;
            Name = config.Name;
        }

        /// <summary>
        /// Supplies a KeyDetectorDuoConfig, which keeps the cast in PortName valid when no
        /// configuration is passed in.
        /// </summary>
        protected override DeviceConfig CreateDefaultConfig()
        {
            return new KeyDetectorDuoConfig();
        }

        /// <summary>
        /// Shutdown runs only on an explicit dispose and only once, guarded by Disposed; the
        /// finally block makes sure base.Dispose still runs if Shutdown throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {
                    if (disposing)
                    {
                        // free managed resources
                        Shutdown();
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #endregion Construction and Destruction

        #region Device Implementation (ClientDevice)

        /// <summary>
        /// Creates the appropriate device service object.
        /// </summary>
        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
        {
            // Only the primary communication is given to the service object; secondaryComm is not
            // passed on.
            return new KeyDetectorDuoDeviceSO(primaryComm);
        }

        /// <summary>
        /// The type is checked before base.OnDeviceAttach runs, so a service object of the wrong
        /// type is refused before the base attaches it.
        /// </summary>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceAttach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
            {
                throw new ArgumentNullException("deviceSO");
            }

            if (!(deviceSO is KeyDetectorDuoDeviceSO))
            {
                throw new InvalidOperationException("Wrong device type, must be of type 'KeyDetectorDuoDeviceSO'");
            }

            // The base attaches first and the handlers are added only once attach has
            // succeeded.
            base.OnDeviceAttach(deviceSO);
            // Only TicketDetected and DataCarrierRead are forwarded from the service object;
            // OnDeviceDetach must remove exactly these two handlers.
            var so = (KeyDetectorDuoDeviceSO)deviceSO;
            so.TicketDetected += DeviceSO_TicketDetected;
            so.DataCarrierRead += DeviceSO_DataCarrierRead;
        }

        /// <summary>
        /// Applies the same null and type checks as attach, so the cast below cannot fail.
        /// </summary>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceDetach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
            {
                throw new ArgumentNullException("deviceSO");
            }

            if (!(deviceSO is KeyDetectorDuoDeviceSO))
            {
                throw new InvalidOperationException("Wrong device type, must be of type 'KeyDetectorDuoDeviceSO'");
            }

            // The handlers are removed before the base detaches, so an event arriving during
            // detach no longer reaches this device.
            var devSO = (KeyDetectorDuoDeviceSO)deviceSO;
            devSO.TicketDetected -= DeviceSO_TicketDetected;
            devSO.DataCarrierRead -= DeviceSO_DataCarrierRead;

            // must be the last statement
            base.OnDeviceDetach(deviceSO);
        }

        /// <summary>
        /// Adds nothing to the base claim handling; it is an override point for claim-time setup.
        /// </summary>
        protected override void OnDeviceClaimed(DeviceClaimOptions options)
        {
            base.OnDeviceClaimed(options);
        }

        /// <summary>
        /// Adds nothing to the base release handling.
        /// </summary>
        protected override void OnDeviceReleased()
        {
            base.OnDeviceReleased();
        }

        /// <summary>
        /// Re-raises a read reported by the service object, with this device as the sender.
        /// </summary>
        private void DeviceSO_DataCarrierRead(Object sender, DataCarrierReadEventArgs args)
        {
            OnDataCarrierRead(args);
        }

        /// <summary>
        /// Forwards a write notification to OnDataCarrierWritten, which raises DataCarrierWritten.
        /// </summary>
        private void DeviceSO_DataCarrierWritten(Object sender, DataCarrierWriteEventArgs args)
        {
            OnDataCarrierWritten(args);
        }

        #endregion Device Implementation

        #region Properties

        /// <summary>
        /// Casts whatever DeviceSO currently holds; casting null gives null, so the forwarding
        /// methods rely on a service object having been attached through OnDeviceAttach, which
        /// enforces the type.
        /// </summary>
        private KeyDetectorDuoDeviceSO SO
        {
            get
            {
                return (KeyDetectorDuoDeviceSO)DeviceSO;
            }
        }

        #endregion Properties

        #region Data Carrier Reader Implementation

        public override String PortName
        {
            // Assumes Configuration is a KeyDetectorDuoConfig; any other configuration type makes
            // this cast throw InvalidCastException.
            get { return ((KeyDetectorDuoConfig)Configuration).PortName; } 
        }

        /// <summary>
        /// Returns the read positions the service object picks for the given ticket media type.
        /// </summary>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TorvoZo.Common.Ticketing.TicketMediaType ticketMediaType)
        {
            CheckInitialized();
            return SO.DetermineSingleReadPosition(ticketMediaType);
        }

        /// <summary>
        /// Kept for callers of the older API.
        /// </summary>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            get
            {
                CheckInitialized();
                return SO.EnabledChipIds;
            }
        }

        /// <summary>
        /// This overload also passes feed parameters; both overloads return the service object's
        /// read result as it is.
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            CheckClaimed();
            return SO.ReadDataCarrier(feedParams, readParams, timeout);
        }

        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout)
        {
            CheckClaimed();
            return SO.ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// Asks the service object whether a carrier is present at the given antenna position.
        /// </summary>
        public Boolean IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
        {
            CheckClaimed();
            return SO.IsDataCarrierPresent(antenna);
        }

        /// <summary>
        /// Raised with this device as sender whenever the attached service object reports a read.
        /// </summary>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        /// <summary>
        /// Raises the 'DataCarrierRead' event.
        /// </summary>
        /// <param name="args">Information associated with the DataCarrierReadEvent</param>
        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)
        {
            // The delegate is copied into a local first, so a handler that unsubscribes between
            // the null check and the call cannot cause a NullReferenceException.
            var handler = DataCarrierRead;
            if (handler != null)
            {
                handler(this, args);
            }
        }

        #endregion Data Carrier Reader Implementation

        #region Data Carrier Writer Implementation

        /// <summary>
        /// Writing is passed to the service object; any outcome is reported through the service
        /// object and not returned here.
        /// </summary>
        public void WriteDataCarrier(DataCarrier dataCarrier)
        {
            CheckClaimed();
            SO.WriteDataCarrier(dataCarrier);
        }

        public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
        {
            CheckClaimed();
            SO.WriteDataCarrier(dataCarrier, writeParams);
        }

        /// <summary>
        /// Raised only through OnDataCarrierWritten.
        /// </summary>
        public event EventHandler<DataCarrierWriteEventArgs> DataCarrierWritten;

        /// <summary>
        /// Raises the 'DataCarrierWritten' event.
        /// </summary>
        /// <param name="args">Information associated with the DataCarrierWritten Event</param>
        protected virtual void OnDataCarrierWritten(DataCarrierWriteEventArgs args)
        {
            // Same local-copy pattern as OnDataCarrierRead.
            var handler = DataCarrierWritten;
            if (handler != null)
            {
                handler(this, args);
            }
        }

        #endregion Data Carrier Writer Implementation

        #region Sound Implementation

        /// <summary>
        /// The sound methods change nothing locally; each one checks the claim and then calls the
        /// matching service object method.
        /// </summary>
        public void Beep()
        {
            CheckClaimed();
            SO.Beep();
        }

        public void Jingle()
        {
            CheckClaimed();
            SO.Jingle();
        }

        /// <summary>
        /// Frequency and duration are passed through unchanged.
        /// </summary>
        public void Sound(int frequency, int duration)
        {
            CheckClaimed();
            SO.Sound(frequency, duration);
        }

        /// <summary>
        /// Plays a sequence of sound entries in one call, using the collection as given.
        /// </summary>
        public void Sound(SoundEntryCollection sounds)
        {
            CheckClaimed();
            SO.Sound(sounds);
        }

        #endregion Sound Implementation

        #region Light Implementation

        /// <summary>
        /// The light methods follow the same pattern as the sound methods: a claim check followed
        /// by a call to the service object.
        /// </summary>
        public void LightOn(LightColor color)
        {
            CheckClaimed();
            SO.LightOn(color);
        }

        public void LightOn(LightColor color1, LightColor color2)
        {
            CheckClaimed();
            SO.LightOn(color1, color2);
        }

        public void LightOff()
        {
            CheckClaimed();
            SO.LightOff();
        }

        public void LightBlink(LightColor color)
        {
            CheckClaimed();
            SO.LightBlink(color);
        }

        public void LightBlink(LightColor color1, LightColor color2)
        {
            CheckClaimed();
            SO.LightBlink(color1, color2);
        }

        /// <summary>
        /// Each colour has its own on-time, passed through unchanged.
        /// </summary>
        public void LightBlink(LightColor color1, int onTime1, LightColor color2, int onTime2)
        {
            CheckClaimed();
            SO.LightBlink(color1, onTime1, color2, onTime2);
        }

        /// <summary>
        /// Alternate and synchronous blinking are separate service object calls taking the same
        /// pair of colours.
        /// </summary>
        public void LightBlinkAlternate(LightColor color1, LightColor color2)
        {
            CheckClaimed();
            SO.LightBlinkAlternate(color1, color2);
        }

        public void LightBlinkSynchronous(LightColor color1, LightColor color2)
        {
            CheckClaimed();
            SO.LightBlinkSynchronous(color1, color2);
        }

        #endregion Light Implementation

        #region IVersionInfoProvider Implementation

        /// <summary>
        /// Identity queries like this one only call CheckInitialized, so they do not need the
        /// device to be claimed.
        /// </summary>
        public Boolean IsWirelessConnection()
        {
            CheckInitialized();
            return SO.IsWirelessConnection();
        }

        /// <summary>
        /// Each read of this property calls the initialization check and then reads the value from
        /// the service object.
        /// </summary>
        public String DeviceSerialNumber
        {
            get
            {
                CheckInitialized();
                return SO.DeviceSerialNumber;
            }
        }

        public String DeviceId
        {
            get
            {
                CheckInitialized();
                return SO.DeviceId;
            }
        }

        /// <summary>
        /// Comes from the service object, like DeviceSerialNumber and DeviceId.
        /// </summary>
        public String CompleteDeviceSerialNumber
        {
            get
            {
                CheckInitialized();
                return SO.CompleteDeviceSerialNumber;
            }
        }

        #endregion IVersionInfoProvider Implementation

        #region Updatable Implementation

        /// <summary>
        /// Building and checking firmware file filters touches no hardware, so only the
        /// initialization check is made.
        /// </summary>
        public FileFilterCollection CreateFirmwareFileNameFilter()
        {
            CheckInitialized();
            return SO.CreateFirmwareFileNameFilter();
        }

        public Boolean IsFirmwareFileNameCorrect(String fileName)
        {
            CheckInitialized();
            return SO.IsFirmwareFileNameCorrect(fileName);
        }

        public Boolean CanHandleFirmwareFile(String fileName)
        {
            CheckInitialized();
            return SO.CanHandleFirmwareFile(fileName);
        }

        /// <summary>
        /// Searching a directory for firmware updates calls both CheckInitialized and CheckOnline
        /// before the service object is asked.
        /// </summary>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(String directoryName, SearchOption searchOption)
        {
            CheckInitialized();
            CheckOnline();
            return SO.CollectFirmwareUpdate(directoryName, searchOption);
        }

        /// <summary>
        /// Each CheckFirmwareUpdate overload makes the same two checks and passes its arguments
        /// straight through.
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory)
        {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory);
        }

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory, SearchOption searchOption)
        {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory, searchOption);
        }

        /// <summary>
        /// useDirectoryVersion is handed to the service object without being read here.
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory, SearchOption searchOption, Boolean useDirectoryVersion)
        {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory, searchOption, useDirectoryVersion);
        }

        /// <summary>
        /// Update firmware file
        /// </summary>
        /// <param name="firmwareUpdate">Firmware update</param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
        {
            // Unlike the firmware search methods, updating calls CheckClaimed.
            CheckClaimed();
            SO.UpdateFirmware(firmwareUpdate);
        }

        /// <summary>
        /// Update firmware file
        /// </summary>
        /// <param name="fileName">A firmware file</param>
        public void UpdateFirmware(String fileName)        // overload method
        {
            CheckClaimed();
            SO.UpdateFirmware(fileName);
        }

        /// <summary>
        /// Sends the file to the sub-device with the given id.
        /// </summary>
        public void UpdateFirmware(String fileName, Int32 subDeviceId)
        {
            CheckClaimed();
            SO.UpdateFirmware(fileName, subDeviceId);
        }

        /// <summary>
        /// Fired from OnNotifySent for download notifications, next to the newer NotifySent event.
        /// </summary>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        /// <summary>
        /// The base handling runs first, and only notifications of type DownloadNotifyEventArgs
        /// lead to FirmwareUpdateChanged.
        /// </summary>
        protected override void OnNotifySent(NotifySentEventArgs args)
        {
            base.OnNotifySent(args);

            var d = args as DownloadNotifyEventArgs;
            if (d != null)
            {
                var eventArgs = new FirmwareUpdateChangedEventArgs();
                // The percentage is rounded up, so progress is never reported lower than it is:
                // 42.1 becomes 43, 99.01 becomes 100, and 0 stays 0.
                eventArgs.UpdateProgress = (Int32)Math.Ceiling(d.PercentageDone);
                EventsHelper.Fire(FirmwareUpdateChanged, this, eventArgs);
            }
        }

        #endregion Updatable Implementation

        #region Bll4PermissionTableManipulator Implementation

        /// <summary>
        /// The permission-table methods only check the claim and pass the table to the service
        /// object.
        /// </summary>
        public void ClearPermissionTable()
        {
            CheckClaimed();
            SO.ClearPermissionTable();
        }

        public void SetPermissionTable(Bll4PermissionTable table)
        {
            CheckClaimed();
            SO.SetPermissionTable(table);
        }
        
        public void ApplyPermissionTable(Bll4PermissionTable table)
        {
            CheckClaimed();
            SO.ApplyPermissionTable(table);
        }

        #endregion Bll4PermissionTableManipulator Implementation

        #region Bll4Configurator Implementation

        public void ClearChipIds()
        {
            CheckClaimed();
            SO.ClearChipIds();
        }

        /// <summary>
        /// Because of params, a call with no arguments passes an empty array to the service object.
        /// </summary>
        public void SetChipIds(params Int32[] chipIds)
        {
            CheckClaimed();
            SO.SetChipIds(chipIds);
        }

        public void ApplyChipIds(params Int32[] chipIds)
        {
            CheckClaimed();
            SO.ApplyChipIds(chipIds);
        }

        /// <summary>
        /// Returns the list as the service object gives it.
        /// </summary>
        public System.Collections.Generic.List<Bll4ConfigRecord> GetConfigRecords()
        {
            CheckClaimed();
            return SO.GetConfigRecords();
        }

        public void SetConfigRecords(System.Collections.Generic.List<Bll4ConfigRecord> configRecords)
        {
            CheckClaimed();
            SO.SetConfigRecords(configRecords);
        }

        public void ClearConfigRecords()
        {
            CheckClaimed();
            SO.ClearConfigRecords();
        }

        #endregion Bll4Configurator Implementation

        #region ITicketDetector Implementation

        /// <summary>
        /// Raised by OnTicketDetected for every detection the attached service object reports.
        /// </summary>
        public event EventHandler<TicketDetectedEventArgs> TicketDetected;

        private void DeviceSO_TicketDetected(Object sender, TicketDetectedEventArgs args)
        {
            OnTicketDetected(args);
        }

        /// <summary>
        /// Sets Device on the incoming args object itself before firing, so handlers read this
        /// device from the args.
        /// </summary>
        protected virtual void OnTicketDetected(TicketDetectedEventArgs args)
        {
            args.Device = this;
            EventsHelper.Fire(TicketDetected, this, args);
        }

        /// <summary>
        /// Activation state is held by the service object; this class stores no copy of it.
        /// </summary>
        public void Activate()
        {
            CheckClaimed();
            SO.Activate();
        }

        public void Deactivate()
        {
            CheckClaimed();
            SO.Deactivate();
        }

        public bool IsActivated()
        {
            CheckClaimed();
            return SO.IsActivated();
        }

        /// <summary>
        /// Returns the service object's list of inserted ticket positions.
        /// </summary>
        public System.Collections.Generic.List<TicketPosition> GetInsertedTickets()
        {
            CheckClaimed();
            return SO.GetInsertedTickets();
        }

        #endregion ITicketDetector Implementation

        #region Bll4Device Implementation

        /// <summary>
        /// Only CheckInitialized is called before this read, unlike the card-access methods below,
        /// which call CheckClaimed.
        /// </summary>
        public UInt32 GetId()
        {
            CheckInitialized();
            return SO.GetId();
        }

        /// <summary>
        /// The command bytes are passed through as given, and the service object's reply bytes are
        /// returned unchanged.
        /// </summary>
        public Byte[] SendIsoCommand(Byte[] isoCommand)
        {
            CheckClaimed();
            return SO.SendIsoCommand(isoCommand);
        }

        /// <summary>
        /// Each Bll4 read takes the antenna or read unit chosen by the caller and returns the
        /// service object's result.
        /// </summary>
        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
        {
            CheckClaimed();
            return SO.ReadTransactionCounter(antenna);
        }

        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
        {
            CheckClaimed();
            return SO.ReadOnlineId(antenna, options);
        }

        public PhysicalCardDataCollection ReadCardData(
            Bll4.ReadUnit antenna,
            Bll4.ReadFlags options)
        {
            CheckClaimed();
            return SO.ReadCardData(antenna, options);
        }

        /// <summary>
        /// This overload takes a collection and returns the collection produced by the service
        /// object.
        /// </summary>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            CheckClaimed();
            return SO.ReadCardData(cardDatas);
        }

        /// <summary>
        /// The chip id, serial number and read unit select the free-space directory to read.
        /// </summary>
        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(UInt32 chipId, UInt64 serialNumber, Bll4.ReadUnit readUnit)
        {
            CheckClaimed();
            return SO.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        /// <summary>
        /// Reads one entry's layer from a directory read earlier with ReadFreeSpaceDirectory.
        /// </summary>
        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
        {
            CheckClaimed();
            return SO.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        /// <summary>
        /// The expiration date may be null; all arguments are passed through unchanged.
        /// </summary>
        public void WriteLayer(Bll4.FreeSpaceDirectory directory, Byte directoryFlags, Int32 layerNumber, DateTime? expirationDate, Byte[] layerData)
        {
            CheckClaimed();
            SO.WriteLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        /// <summary>
        /// Returns the Int32 produced by the service object for the new layer.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public Int32 CreateLayer(Bll4.FreeSpaceDirectory directory, Byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            CheckClaimed();
            return SO.CreateLayer(directory, directoryFlags, expirationDate, layerData);
        }

        /// <summary>
        /// Removes the numbered layer from the given free-space directory.
        /// </summary>
        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, Int32 layerNumber)
        {
            CheckClaimed();
            SO.DeleteLayer(directory, layerNumber);
        }

        /// <summary>
        /// The Directory-based overloads below repeat the free-space ones with application and
        /// company numbers and write flags.
        /// </summary>
        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
        {
            CheckClaimed();
            return SO.ReadDirectory(antenna);
        }

        public Bll4.Layer ReadLayer(Bll4.Directory directory, Int32 layerNumber)
        {
            CheckClaimed();
            return SO.ReadLayer(directory, layerNumber);
        }

        public void WriteLayer(Bll4.Directory directory, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            CheckClaimed();
            SO.WriteLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Returns the Int32 produced by the service object for the layer it creates.
        /// </summary>
        public Int32 CreateLayer(Bll4.Directory directory, Int32 applicationNumber, Int32 companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            CheckClaimed();
            return SO.CreateLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        public void DeleteLayer(Bll4.Directory directory, Int32 layerNumber)
        {
            CheckClaimed();
            SO.DeleteLayer(directory, layerNumber);
        }

        #endregion Bll4Device Implementation

        #region IIOPortProvider Members

        /// <summary>
        /// Returns the input port status read from the service object.
        /// </summary>
        public InputPortStatus GetInputPortStatus()
        {
            CheckClaimed();
            return SO.GetInputPortStatus(); 
        }

        /// <summary>
        /// Port number, on/off state and duration are passed through unchanged.
        /// </summary>
        public void SetOutputPort(Int32 port, bool onOff, Int32 duration)
        {
            CheckClaimed();
            SO.SetOutputPort(port, onOff, duration);
        }

        #endregion
    }
    // ===============================================================================
}
