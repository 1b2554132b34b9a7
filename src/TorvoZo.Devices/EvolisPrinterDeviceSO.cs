#region Using directives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Management;
using System.Text;
using System.Threading;

using Evolis = TorvoZo.Devices.EvolisPrinter;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Time;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

#endregion

namespace TorvoZo.Devices {
    /// <summary>
    /// Solution based device driver for the Evolis printer.
    /// </summary>
    public class EvolisPrinterDeviceSO : DeviceSO,
        IStateful,
        IDataCarrierReader,
        ITicketPositioner, ITicketTransporter,
        ITicketPrinter, ITicketPrinterDevice, ITicketPrinter2,
        ITicketProducer2,
        IUpdatable {

        #region Fields

        /// <summary>
        /// This is non-null exactly while a production runs, from InitProduction to EndProduction,
        /// and is accessed only under _productionContextSynchronizer.
        /// </summary>
        private EvolisPrinterProductionContext _productionContext;
        private EvolisPrinter _theEvolisDevice;
        private KeyDetectorDuo _theKDDuoDevice;
        private Bll4DataCarrierAccess _bll4DataCarrierAccess;
        /// <summary>
        /// This is set by OnDeviceConnected and cleared on disconnect or after the first failed
        /// alive check.
        /// </summary>
        private bool _handleAliveFaults;

        /// <summary>Occurs when firmware update changed.</summary>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        #endregion

        #region Properties

        public string DeviceId {
            get {
                // This returns the same value as CompleteDeviceSerialNumber.
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        public string CompleteDeviceSerialNumber {
            get {
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        public string DeviceSerialNumber {
            get {
                return SerialNumber;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the device is wireless connected (e.g. via WLAN/Wifi). (Always return false!)
        /// </summary>
        /// <value>Always returning <c>false</c>.</value>
        public bool IsWirelessConnection() {
            return false;
        }

        #endregion

        #region IUpdatable - Member

        /// <summary>
        /// Creates the file name filter collection for firmware update, for this printer device.
        /// </summary>
        /// <returns>The collection of the firmware files.</returns>
        public FileFilterCollection CreateFirmwareFileNameFilter()
        {
            return CreateFirmwareFileNameFilterKD();
        }

        /// <summary>
        /// Check, if the specified file name is a valid firmware file name, for this printer device.
        /// </summary>
        /// <param name="fileName">The firmware file.</param>
        /// <returns><c>true</c> if firmware has valid name, otherwise <c>false</c>.</returns>
        public bool IsFirmwareFileNameCorrect(string fileName)
        {
            return IsFirmwareFileNameCorrectKD(fileName);
        }

        /// <summary>
        /// Check, if this printer device can handle the specified firmware, represented by the filename specified.
        /// </summary>
        /// <param name="fileName">The firmware file name.</param>
        /// <returns><c>true</c> if device can use firmware, otherwise <c>false</c>.</returns>
        public bool CanHandleFirmwareFile(string fileName)
        {
            return CanHandleFirmwareFileKD(fileName);
        }

        /// <summary>
        /// Collect all firmware versions from the specified directory with the specified search option.
        /// </summary>
        /// <param name="directoryName">The directory to search.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>The collection of the existing firmware files.</returns>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
        {
            return CollectFirmwareUpdateKD(directoryName, searchOption);
        }

        /// <summary>
        /// Check, if the there are firmware updates available, for this printer device.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <returns>Firmware updates.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
        {
            return CheckFirmwareUpdateKD(directory);
        }

        /// <summary>
        /// Checks, if the there are firmware updates available, for this printer device.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Firmware updates.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption)
        {
            return CheckFirmwareUpdateKD(directory, searchOption);
        }

        /// <summary>
        /// Checks, if the there are firmware updates available, for this printer device.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="useDirectoryVersion">if set to <c>true</c> use also firmware files in sub-directories.</param>
        /// <returns> Firmware updates.</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion)
        {
            return CheckFirmwareUpdateKD(directory, searchOption, useDirectoryVersion);
        }

        /// <summary>
        /// Update the firmware with the specified firmware file, for this printer device.
        /// Same as 'UpdateFirmwareKD(firmwareUpdate.FullFileName)'.
        /// </summary>
        /// <param name="firmwareUpdate">The firmware update.</param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
        {
            UpdateFirmwareKD(firmwareUpdate);
        }

        /// <summary>
        /// Update the firmware of the printer device with the specified firmware file.
        /// </summary>
        /// <param name="fileName">The firmware file in HEX.</param>
        public void UpdateFirmware(string fileName) {
            UpdateFirmwareKD(fileName);
        }
        /// <summary>
        /// Update the firmware of the printer device with the specified firmware file.
        /// </summary>
        /// <param name="fileName">The firmware file in HEX.</param>
        /// <param name="subDeviceId">The sub device id, where the firmware should be updated.</param>
        public void UpdateFirmware(string fileName, int subDeviceId) {
            UpdateFirmwareKD(fileName, subDeviceId);
        }
        #endregion

        #region IUpdatable - KD-Firmware-Member

        /// <summary>
        /// Creates the KD file name filter collection for firmware update, for this printer device.
        /// </summary>
        /// <returns>The KD collection of the firmware files.</returns>
        private FileFilterCollection CreateFirmwareFileNameFilterKD() {
            return new FileFilterCollection() { new FileFilter("KeyDetector DUO firmware (KM*.o70)", "KM??????.o70") };
        }

        /// <summary>
        /// Check, if the specified file name from a BLL4-Bootloader-Firmware is a valid firmware file name.
        /// </summary>
        /// <param name="fileName">The BLL4-Bootloader-Firmware file.</param>
        /// <returns><c>true</c> if firmware has valid name, otherwise <c>false</c>.</returns>
        private bool IsFirmwareFileNameCorrectKD(string fileName) {
            bool result = false;

            // IsFirmwareFileNameCorrectKD in printer (due to KD)
            string fileNameNoPath = Path.GetFileName(fileName);
            // Only the "KM" prefix and the "o70" ending are checked, case-insensitively. Neither
            // the dot nor the six characters of the "KM??????.o70" filter are required here, so
            // "km1.O70" is accepted.
            if (fileNameNoPath.StartsWith("KM", StringComparison.OrdinalIgnoreCase)
             && fileNameNoPath.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                result = true;
            }

            return result;
        }

        /// <summary>
        /// Check, if this printer device can handle the specified firmware, represented by the filename specified.
        /// </summary>
        /// <param name="fileName">The firmware file name.</param>
        /// <returns><c>true</c> if device can use firmware, otherwise <c>false</c>.</returns>
        private bool CanHandleFirmwareFileKD(string fileName)
        {
            return true;
        }

        /// <summary>
        /// Collect all available printer firmware versions from the specified directory with the specified search option.
        /// </summary>
        /// <param name="directoryName">The directory to search.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>The collection of the existing firmware files.</returns>
        private Collection<FirmwareUpdate> CollectFirmwareUpdateKD(string directoryName, SearchOption searchOption)
        {
            // An empty string counts as null and raises ArgumentNullException. A directory that
            // does not exist raises ArgumentException.
            if (string.IsNullOrEmpty(directoryName))
                throw new ArgumentNullException("directoryName");
            if (!Directory.Exists(directoryName))
                throw new ArgumentException("directoryName");

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // Files are matched as "KM", six characters and ".o70", and are collected against the
            // version of the reader, not the printer.
            result = DeviceHelper.CollectFirmwareUpdate("KeyDetector DUO", "KM", "??????", ".o70",
                directoryName, searchOption, _theKDDuoDevice.Version);

            return result;
        }

        /// <summary>
        /// Checks, if the there are firmware updates available, for this printer device.
        /// Same as used in 'UpdateFirmwareKD()'.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <returns>Firmware updates.</returns>
        private Collection<FirmwareUpdate> CheckFirmwareUpdateKD(string directory)
        {
            // By default all subdirectories are searched.
            return CheckFirmwareUpdateKD(directory, SearchOption.AllDirectories);
        }

        /// <summary>
        /// Checks, if the there are firmware updates available, for this printer device.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>Firmware updates.</returns>
        private Collection<FirmwareUpdate> CheckFirmwareUpdateKD(string directory, SearchOption searchOption)
        {
            // By default directory versions are not used.
            return CheckFirmwareUpdateKD(directory, searchOption, false);
        }

        /// <summary>
        /// Checks, if the there are firmware updates available, for this printer device.
        /// </summary>
        /// <param name="directory">The directory with the firmware files.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="useDirectoryVersion">if set to <c>true</c> use also firmware files in sub-directories.</param>
        /// <returns> Firmware updates.</returns>
        private Collection<FirmwareUpdate> CheckFirmwareUpdateKD(
            string directory, SearchOption searchOption, bool useDirectoryVersion)
        {
            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // Collect firmwares from downloadDirectory
            Collection<FirmwareUpdate> firmwareUpdates = CollectFirmwareUpdateKD(directory, searchOption);
            result = DeviceHelper.FilterFirmwareUpdates(firmwareUpdates, useDirectoryVersion);

            return result;
        }

        /// <summary>
        /// Update the firmware with the specified firmware file, for this printer device.
        /// Same as 'UpdateFirmwareKD(firmwareUpdate.FullFileName)'.
        /// </summary>
        /// <param name="firmwareUpdate">The firmware update.</param>
        private void UpdateFirmwareKD(FirmwareUpdate firmwareUpdate)
        {
            if (firmwareUpdate == null)
                throw new ArgumentNullException("firmwareUpdate");

            UpdateFirmwareKD(firmwareUpdate.FullFileName);
        }

        /// <summary>
        /// Update the firmware of the printer device with the specified firmware file.
        /// </summary>
        /// <param name="fileName">The printer firmware file in HEX.</param>
        private void UpdateFirmwareKD(string fileName, int subDeviceId) {
            UpdateFirmwareKD(fileName);
        }
        /// <summary>
        /// The checks run in this order: non-empty name, existing file, name pattern, device
        /// handling. Both the pattern check and the handling check raise
        /// FirmwareDownloadInvalidFileName.
        /// </summary>
        private void UpdateFirmwareKD(string fileName) {
            if (string.IsNullOrEmpty(fileName))
                throw new ArgumentNullException("fileName");

            if (!File.Exists(fileName))
                throw new FileNotFoundException("Firmware file not found", fileName);

            if (!this.IsFirmwareFileNameCorrectKD(fileName))
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);

            if (!this.CanHandleFirmwareFileKD(fileName))
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);

            Trace.Write("KeyDetectorDuoDeviceSO.FirmwareUpdate() entered", TraceLevel.Debug, "Evolis", "CDL");
            DeviceHelper.TraceDeviceVersionInfo(_theKDDuoDevice, TraceLevel.Info, "Evolis", "CDL");
            Trace.Write("Applying firmware file " + Path.GetFileName(fileName), TraceLevel.Info, "Evolis", "CDL");

            // ensure device is not operated while updating firmware
            lock (this._theEvolisDevice.Synchronizer) {
                // downlaod state
                try {
                    // The Enter, Download, Reconnect and Exit phases are each reported with a 0
                    // and a 100 notification. Download, Reconnect and Exit send their 100 from
                    // finally blocks, so listeners see them closed even when the update throws.
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
                    Thread.Sleep(100);
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100.0));

                    // A failing EnterBoot is only traced, so the download below is still
                    // attempted.
                    try {
                        // to elimite the beginning communication problems from PC, we open and close the device before the firmware download
                        _theKDDuoDevice.EnterBoot();
                    } catch (Exception ex) {
                        Trace.WriteException("Ignoring error during 'EnterBoot' of firmware update!", ex, "Evolis", "CDL");
                    }

                    #region download
                    try {
                        try {
                            // The reader is switched to download communication before any line is
                            // sent, and switched back only in the reconnect block. When the
                            // download throws, control leaves before that block, and only the Exit
                            // notifications follow.
                            _theKDDuoDevice.SwitchCommunication(true);
                            OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 0));
                            // The download is tried up to five times. Each attempt reopens the
                            // file and resends it from the first line. Only a failure on the fifth
                            // attempt is rethrown, and it is wrapped below as
                            // FirmwareDownloadFailed. An attempt that ends without an exception
                            // stops the loop, and an empty file counts as such an attempt.
                            for (int i = 5; i > 0; i--) {
                                bool readSuccess = true;
                                try {
                                    int state = -1;
                                    using (StreamReader s = new StreamReader(fileName)) {
                                        // wait a short time between dtr expression
                                        Thread.Sleep(5);
                                        string line;
                                        while ((line = s.ReadLine()) != null) {
                                            _theKDDuoDevice.LoadBootData(line);
                                            // BaseStream.Position advances by whole buffer fills
                                            // of the StreamReader, not per line. The percentage
                                            // therefore climbs in steps and can reach 100 before
                                            // the last lines are sent; for example, position 2048
                                            // of an 8192-byte file gives 25. For an empty file no
                                            // line is read, so this division never runs with a
                                            // zero length.
                                            int progress = Convert.ToInt32(Math.Round(Convert.ToDecimal(s.BaseStream.Position) / Convert.ToDecimal(s.BaseStream.Length) * 100, 0));
                                            // An event is raised only when the rounded percentage
                                            // changes, so one attempt sends at most 101 Download
                                            // notifications. The state is declared anew on each
                                            // attempt, so after a retry the reported progress
                                            // drops back and climbs again.
                                            if (progress != state) {
                                                state = progress;
                                                OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, state));
                                            }
                                        }
                                    }
                                } catch {
                                    readSuccess = false;
                                    if (i <= 1) {
                                        throw;
                                    }
                                }
                                if (readSuccess) {
                                    break;
                                }
                            }
                        } catch (Exception ex) {
                            Trace.WriteException("Error during firmware update!", ex, "Evolis", "CDL");
                            throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                        }
                    } finally {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100.0));
                    }
                    #endregion

                    #region reconnect
                    try {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));
                        _theKDDuoDevice.SwitchCommunication(false);
                        // OnDeviceConnected runs one second after switching back. It clears all
                        // incidents and reads the feeder sensors again.
                        Thread.Sleep(1000);
                        this.OnDeviceConnected();
                        // The active configuration is reapplied after the update. ApplyConfig
                        // returns early while the printer still reports DeviceState.Download.
                        DeviceConfig deviceConfig = this.ActiveConfig;
                        if (deviceConfig != null)
                            this.ApplyConfig(deviceConfig);
                    } catch (Exception ex) {
                        Trace.WriteException("Error during reconnect after firmware update!", ex, "Evolis", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    } finally {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100.0));
                    }
                    #endregion
                } finally {
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
                    Thread.Sleep(100);
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100.0));
                }

                // The device state is taken from the reader, which is the device whose firmware
                // was loaded.
                this.SetDeviceState(_theKDDuoDevice.DeviceState);
                this.SetDeviceBusyState(DeviceBusyState.Idle);
                this.SetPowerState(PowerState.Online);
                // With this option set, listeners get an extra Offline and then Online change, 100
                // ms apart. This reports a power-state change even when setting Online just above
                // changed nothing.
                if (this.ActiveConfig != null && this.ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate) {
                    this.SetPowerState(PowerState.Offline);
                    Thread.Sleep(100);
                    this.SetPowerState(PowerState.Online);
                }
            }

            Trace.Write("Firmware update OK!", TraceLevel.Info, "Evolis", "CDL");
            DeviceHelper.TraceDeviceVersionInfo(_theKDDuoDevice, TraceLevel.Info, "Evolis", "CDL");
            Trace.Write("KeyDetectorDuoDeviceSO.UpdateFirmware() finished", TraceLevel.Debug, "Evolis", "CDL");
        }
        #endregion

        #region Production Context

        /// <summary>Synchronizes access to field '_productionContext'. </summary>
        Synchronizer _productionContextSynchronizer = new Synchronizer();

        /// <summary>Assigns a new production context.</summary>
        /// <param name="productionContext">The production context.</param>
        private void AssignNewProductionContext(EvolisPrinterProductionContext productionContext) {
            // InitProduction calls this only when no context exists, since it rejects a second
            // production first.
            if (productionContext == null)
                throw new ArgumentNullException("productionContext");

            lock (this._productionContextSynchronizer) {
                if (this._productionContext != null) {
                    this._productionContext = null;
                }
                this._productionContext = productionContext;
            }
        }

        /// <summary>Clears the production context.</summary>
        private void ClearProductionContext() {
            lock (this._productionContextSynchronizer) {
                if (this._productionContext != null) {
                    // clean up code
                    this._productionContext = null;
                }
            }
        }

        /// <summary>Determines whether device is in production mode.</summary>
        private bool InProductionMode() {
            bool result;

            lock (this._productionContextSynchronizer) {
                result = (this._productionContext != null);
            }

            return result;
        }

        /// <summary>Gets the production context.</summary>
        private EvolisPrinterProductionContext GetProductionContext() {
            EvolisPrinterProductionContext result;

            lock (this._productionContextSynchronizer) {
                result = this._productionContext;
            }

            return result;
        }

        #endregion

        #region Productioncommand helper - Member

        /// <summary>
        /// The card feed and sequence start happen only once per production. Every production step
        /// calls this method, and StartCommandDone turns the later calls into no-ops until
        /// SendSequenceEnd resets the flag.
        /// </summary>
        private void SendSequenceStart(EvolisPrinterProductionContext context) {
            if (context == null) {
                throw new ArgumentNullException("context");
            }

            if (!context.StartCommandDone) {
                // check where to feed ticket from
                if (context.FeedParams != null) {
                    switch(context.FeedParams.FeedPosition) {
                        // Internal feeds nothing and requires a card already in print position.
                        case TicketPosition.Internal:
                            if (!IsTicketInPrintPosition()) {
                                throw new DeviceException(DeviceErrorCode.NoTicket, "no ticket in internal position");
                            }
                            break;
                        // Manual and External move nothing here.
                        case TicketPosition.Manual:
                        case TicketPosition.External:
                            break;
                        case TicketPosition.Tray1:
                        case TicketPosition.Tray2: {
                                // NOTE: the old implementation always used TicketInsertMode.Automatic
                                // let the Evolis printer do the feeding, to avoid -305 (feeder empty)
                                EvolisPrinter.TicketInsertMode insertMode = GetEvolisTicketInsertMode(context.FeedParams.FeedPosition);
                                _theEvolisDevice.SetTicketInsertMode(insertMode);
                                this.Feed(context.FeedParams.FeedPosition);
                            }
                            break;
                        default:
                            throw new DeviceException(DeviceErrorCode.DeviceError, "invalid feed position");
                    }
                } else {
                    // Without feed parameters the card must already be in print position.
                    if (!IsTicketInPrintPosition()) {
                        throw new DeviceException(DeviceErrorCode.NoTicket, "no ticket in internal position");
                    }
                }

                // With the external antenna nothing is sent to the printer. The flag below is
                // still set, so the feed is not repeated by later steps.
                if (!context.EvolisUsesExternalAntenna) {
                    if (context.PrintParams != null
                     && ((context.PrintParams.PrintAction & TicketPrintAction.ClearPrintBuffer) != 0)
                        ) {
                        _theEvolisDevice.ClearBitmap(EvolisPrinter.PrintColor.Black);
                    }

                    // The contrast stored in the production context is set before SequenceStart,
                    // so it applies to the sequence being opened.
                    _theEvolisDevice.SetPrintContrast(EvolisPrinter.PrintColor.Black, context.EvolisPrintContrast);
                    _theEvolisDevice.SequenceStart();
                }

                context.StartCommandDone = true;
            }
        }

        /// <summary>
        /// The printer sequence is closed only if it was opened in this production and no external
        /// antenna is used. The flag is reset in every case, so the next step starts a new
        /// sequence.
        /// </summary>
        private void SendSequenceEnd(EvolisPrinterProductionContext context) {
            if (context == null) {
                throw new ArgumentNullException("context");
            }

            if (!context.EvolisUsesExternalAntenna && context.StartCommandDone) {
                if (context.EvolisEjectTicket) {
                    _theEvolisDevice.SequenceEnd();
                } else {
                    // we cannot simply call SequenceEnd, because with Evolis PriTal it will really
                    // drop the ticket from the feeder. Therefore we must do something different... (like the Enforcer did)
                    _theEvolisDevice.SetLine(new Point(1, 1), new Size(1, 1));
                    _theEvolisDevice.PrintLayer(EvolisPrinter.PrintColor.Black);
                }
            }

            context.StartCommandDone = false;
        }

        #endregion

        #region ITicketProducer2 - Member

        public void InitProduction(params ProductionParamsBase[] prodParamsList) {
            if (prodParamsList == null) {
                throw new ArgumentNullException("prodParamsList");
            }

            Trace.Write("EvolisPrinterDeviceSO.InitProduction() entered", TraceLevel.Debug, "Evolis", "CDL");

            // Only one production can run at a time. A second InitProduction before EndProduction
            // is rejected, and the running context is left untouched.
            if (InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            // Extract ticket feed parameters
            var feedParams = DeviceHelper.ExtractParams<TicketFeedParams>(prodParamsList);

            // Internal is accepted in addition to the capability list, which names only the trays,
            // Manual and External. Missing feed parameters are allowed, and then the card must
            // already be in print position when the first step runs.
            if (feedParams != null
                && feedParams.FeedPosition != TicketPosition.Internal
                && !Capabilities.TicketFeedPositions.Contains(feedParams.FeedPosition)) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "invalid feed position");
            }

            // establish a new production context, that contains all data for all the next steps involved in the production
            var deviceStatus = new EvolisPrinterStatusInfo();
            // The current black contrast is captured in the status snapshot when the production
            // starts.
            deviceStatus.ContrastBlack = _theEvolisDevice.GetPrintContrast(EvolisPrinter.PrintColor.Black);
            // MyActiveConfig casts ActiveConfig and throws if it is not an EvolisPrinterConfig.
            var productionContext = new EvolisPrinterProductionContext(MyActiveConfig, deviceStatus, prodParamsList);
            AssignNewProductionContext(productionContext);

            Trace.Write("EvolisPrinterDeviceSO.InitProduction() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        public DataCarrier ReadTicket(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            if (feedParams == null) {
                throw new ArgumentNullException("feedParams");
            }
            if (readParams == null) {
                throw new ArgumentNullException("readParams");
            }

            if (!InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "method 'InitProduction()' not called!");
            }

            if (feedParams.FeedPosition != TicketPosition.Internal
                && !Capabilities.TicketFeedPositions.Contains(feedParams.FeedPosition)) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "invalid feed position");
            }
            if (readParams.ReadPositions == null || readParams.ReadPositions.Length == 0) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "antenna must be defined");
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadTicket() entered", TraceLevel.Debug, "Evolis", "CDL");
            DataCarrier result = null;

            try {
                // tell portable device what to read
                EvolisPrinterProductionContext productionContext = GetProductionContext();
                productionContext.FeedParams = feedParams;
                productionContext.ReadParams = readParams;

                // move ticket
                SendSequenceStart(productionContext);

                // Read at external antenna
                if (result == null && readParams.ContainsReadPosition(DataCarrierReadWritePosition.ExternalAntenna)) {
                    result = ReadTicketImpl(feedParams, readParams, 500);
                }

                // Read at internal position
                if (result == null && readParams.ContainsReadPosition(DataCarrierReadWritePosition.InternalAntenna)) {
                    result = ReadTicketImpl(feedParams, readParams, 1500);
                }

                // Barcode "scanning"
                if (result == null && readParams.ContainsReadPosition(DataCarrierReadWritePosition.BarcodeScanner)) {
                    // With CreateOnly, an empty barcode identification is returned without
                    // touching the device.
                    if (readParams.CreateOnly) {
                        result = new DataCarrier(IdentificationHelper.CreateEmptyBarcodeTicketIdentification(), DataCarrierReadWritePosition.BarcodeScanner);
                    } else {
                        // Specific firmware must be written to printer in order to force the device master to
                        // send the instruction to read a barcode. Otherwise an empty data carrier will be returned ({0000000000}).
                        throw new DeviceException(DeviceErrorCode.DeviceError, "Reading of barcode is not supported!");
                    }
                }
            } catch (Bll4DeviceException ex) {
                // The antenna comes from the exception data set by ReadTicketImpl. When the key is
                // missing, for example for an error raised before the scan, None is used and the
                // card is treated as being inside the printer.
                Bll4.ReadUnit readUnit = Bll4.ReadUnit.None;

                if (ex.Data["Bll4ReadAntenna"] != null)
                    readUnit = (Bll4.ReadUnit)ex.Data["Bll4ReadAntenna"];

                // Recovery runs only for a card inside the printer. Errors of the recovery feed
                // are swallowed, so the original error is the one reported.
                if ((readUnit & Bll4.ReadUnit.ExternalAntenna) == 0) {
                    // something went wrong after the ticket was lifted into the print position
                    // => tell printer to use automatic feed command
                    try {_theEvolisDevice.FeedTicket();} catch {};
                }
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            } catch (EvolisPrinterException ex) {
                // A feeder-empty or card-jam printer error maps to DeviceOutOfPaper, and every
                // other printer error maps to DataCarrierReadError. DeviceExceptions such as
                // NoTicket pass through unwrapped.
                if (ex.EvolisPrinterError == EvolisPrinterError.FEEDER_EMPTY || ex.EvolisPrinterError == EvolisPrinterError.CARD_JAM) {
                    throw new DeviceException(DeviceErrorCode.DeviceOutOfPaper, ex);
                } else {
                    throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
                }
            }

            // The result is still null here when readParams lists none of the three positions
            // handled above.
            if (result == null) {
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError);
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadTicket() finished", TraceLevel.Debug, "Evolis", "CDL");
            return result;
        }

        /// <summary>
        /// Reads a ticket.
        /// Note: the device must have been prepared to the print head by using the 'SequenceStart' command
        /// of the 'EvolisPrinter' class!
        /// </summary>
        private DataCarrier ReadTicketImpl(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            DataCarrier dataCarrier = null;

            // Where to feed ticket from (tray, manual feeding, external antenna)?
            EvolisPrinter.FeedTicketType feedPos = GetEvolisTicketPosition(feedParams.FeedPosition);

            // Read options
            Bll4.ReadUnit readUnit = GetBll4ReadUnit(readParams.ReadPositions);

            // Read data carrier at once
            Bll4.ReadUnit bll4ReadUnit = AutoScan3(feedPos, readUnit, timeout);
            // The NoTicket exception is thrown before the try block below, so it carries no
            // antenna data.
            if (bll4ReadUnit == Bll4.ReadUnit.None) {
                // external antenna must not be null!
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            try {
                int retriesOnError = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly) {
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(bll4ReadUnit, secureFlags, retriesOnError);
                } else {
                    Bll4.Technology bll4Technology = Bll4DataCarrierAccess.CreateBll4TechnologyFlags(readParams.Technology);
                    Bll4.ReadFlags readFlags = Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);

                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(
                        bll4Technology, bll4ReadUnit, readFlags, secureFlags, retriesOnError);
                }

                if (dataCarrier == null) {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }
            } catch (Exception ex) {
                // add info to exception to calculate proper device error code
                ex.Data["Bll4ReadAntenna"] = bll4ReadUnit;
                // The antenna is attached to every exception leaving the read, including
                // NoDataCarrierRead, so the caller can tell whether the card is inside the
                // printer.
                throw;
            }

            return dataCarrier;
        }

        public void SetImprint(Bitmap imprint) {
            if (imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            if (!InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "method 'InitProduction()' not called!");
            }

            Trace.Write("EvolisPrinterDeviceSO.SetImprint() entered", TraceLevel.Debug, "Evolis", "CDL");

            try {
                EvolisPrinterProductionContext productionContext = GetProductionContext();

                // move ticket prior to print
                SendSequenceStart(productionContext);

                // With the external antenna the imprint is never sent to the printer.
                if (!productionContext.EvolisUsesExternalAntenna) {
                    // The bitmap is dithered and then rotated before it goes into the black print
                    // buffer, in the same order as in UpdatePrintBuffer and PrintTicket(Bitmap,
                    // ...).
                    DeviceHelper.DitherBitmap(imprint);
                    DeviceHelper.RotateImage(imprint);
                    _theEvolisDevice.SetPrintBuffer(EvolisPrinter.PrintColor.Black, imprint);
                }
            } catch (EvolisPrinterException ex) {
                if (ex.EvolisPrinterError == EvolisPrinterError.FEEDER_EMPTY || ex.EvolisPrinterError == EvolisPrinterError.CARD_JAM) {
                    throw new DeviceException(DeviceErrorCode.DeviceOutOfPaper, ex);
                } else {
                    throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
                }
            } catch (DeviceException ex) {
                // DeviceExceptions, for example NoTicket from the sequence start, are wrapped as
                // DeviceError with the original kept as the inner exception.
                throw new DeviceException(DeviceErrorCode.DeviceError, "error when setting imprint", ex);
            }

            Trace.Write("EvolisPrinterDeviceSO.SetImprint() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        public void SetDataCarrier(DataCarrier dataCarrier) {
            if (dataCarrier == null) {
                throw new ArgumentNullException("dataCarrier");
            }
            if (!InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "method 'InitProduction()' not called!");
            }

            Trace.Write("EvolisPrinterDeviceSO.SetDataCarrier() entered", TraceLevel.Debug, "Evolis", "CDL");

            try {
                EvolisPrinterProductionContext productionContext = GetProductionContext();

                // verification ?
                bool verify = this.MyActiveConfig.VerifyBll;
                if (productionContext.WriteParams != null && productionContext.WriteParams.Verify.HasValue) {
                    verify = productionContext.WriteParams.Verify.Value;
                }

                // move ticket after check print
                SendSequenceStart(productionContext);

                // set bar code layer data
                if (dataCarrier.HasPendingLayerUpdates(new Type[] { typeof(BarcodeLayer) })) {
                    SendBarcodeLayer(dataCarrier);
                }

                // set RF layer data
                if (dataCarrier.HasPendingLayerUpdates(new Type[] { typeof(RFLayer), typeof(FreeSpaceLayer), typeof(MifareLayer) })) {
                    // For internal reads the card is moved from print position to the smart card
                    // station and given 150 ms before writing.
                    if (dataCarrier.ReadPosition == DataCarrierReadWritePosition.InternalAntenna) {
                        // move ticket from Print Position to Smart Card Position

                        _theEvolisDevice.FeedToSmartCardContactStation();
                        Thread.Sleep(150);
                    }
                    this._bll4DataCarrierAccess.Write(dataCarrier, verify);
                }
            } catch (Bll4DeviceException ex) {
                // The recovery feed is skipped only for a card at the external antenna.
                if (dataCarrier.ReadPosition != DataCarrierReadWritePosition.ExternalAntenna) {
                    // something went wrong after the ticket was lifted into the print position
                    // => tell printer to use automatic feed command
                    try {_theEvolisDevice.FeedTicket();} catch {};
                }
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            } catch (EvolisPrinterException ex) {
                if (ex.EvolisPrinterError == EvolisPrinterError.FEEDER_EMPTY || ex.EvolisPrinterError == EvolisPrinterError.CARD_JAM) {
                    throw new DeviceException(DeviceErrorCode.DeviceOutOfPaper, ex);
                } else {
                    throw new DeviceException(DeviceErrorCode.DeviceError, ex);
                }
            } catch (DeviceException ex) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "error when setting layer data", ex);
            }

            Trace.Write("EvolisPrinterDeviceSO.SetDataCarrier() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        /// <summary>
        /// Layers without data are skipped, because GetEvolisBarcodeBlock rejects empty data.
        /// </summary>
        private void SendBarcodeLayer(DataCarrier dataCarrier) {
            var barcodeLayers = dataCarrier.RetrieveLayers<BarcodeLayer>(LayerAction.Create);
            foreach (var barcodeLayer in barcodeLayers) {
                if (barcodeLayer.GetData().Length > 0) {
                    SendBarcodeLayer(barcodeLayer);
                }
            }
        }

        private void SendBarcodeLayer(BarcodeLayer barcodeLayer) {
            var printCaps = this.Capabilities.PrintingCaps;
            EvolisBarcodeBlock block = GetEvolisBarcodeBlock(barcodeLayer.GetData(), barcodeLayer.WritePosition, printCaps);

            if (block != null) {
                var productionContext = GetProductionContext();
                productionContext.EvolisBarcodeDatas.Add(block);
            }
        }

        public void Produce() {
            if (!InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "method 'InitProduction()' not called!");
            }

            Trace.Write("EvolisPrinterDeviceSO.Produce() entered", TraceLevel.Debug, "Evolis", "CDL");

            try {
                EvolisPrinterProductionContext productionContext = GetProductionContext();

                // move ticket prior to print
                SendSequenceStart(productionContext);

                // Each queued barcode sets its own rotation before its data. The queue is not
                // emptied here; it lives until EndProduction drops the context.
                foreach (EvolisBarcodeBlock barcode in productionContext.EvolisBarcodeDatas) {
                    _theEvolisDevice.SetWriteRotation(barcode.Direction);
                    _theEvolisDevice.SetBarcodeData(barcode);
                }

                // The sequence is ended after the barcodes, so they go into the same printer job
                // as the imprint.
                SendSequenceEnd(productionContext);
            } catch (DeviceException ex) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "error when producing the ticket", ex);
            }

            Trace.Write("EvolisPrinterDeviceSO.Produce() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        /// <summary>
        /// This may be called without a running production, and then it does nothing.
        /// </summary>
        public void EndProduction() {
            Trace.Write("EvolisPrinterDeviceSO.EndProduction() entered", TraceLevel.Debug, "Evolis", "CDL");

            if (InProductionMode()) {
                ClearProductionContext();
            }

            Trace.Write("EvolisPrinterDeviceSO.EndProduction() finished", TraceLevel.Debug, "Evolis", "CDL");
        }
        #endregion

        #region Methods and Functions

        /// <summary>
        /// The width comes from DataCarrierHelper, using the data length, a narrow value scaled by
        /// the multiplier and a fixed wide value per ratio. With multiplier 3, R12 gives narrow
        /// 0.254 and wide 2.0, and R25 gives narrow 0.508 and wide 2.5. Any other ratio throws
        /// InvalidOperationException.
        /// </summary>
        internal static float CalculateI2Of5BarcodeWidth(int length, EvolisPrinter.BarcodeRatio barcodeRatio, int ratioMultiplier) {
            float result = 0.0f;
            switch (barcodeRatio) {
                case EvolisPrinter.BarcodeRatio.R12: {
                        float narrow = 0.08466666F * ratioMultiplier;
                        float wide = 2.0f;
                        result = DataCarrierHelper.CalculateI2Of5BarcodeWidth(length, narrow, wide);
                        break;
                    }
                case EvolisPrinter.BarcodeRatio.R13: {
                        float narrow = 0.08466666F * ratioMultiplier;
                        float wide = 3.0f;
                        result = DataCarrierHelper.CalculateI2Of5BarcodeWidth(length, narrow, wide);
                        break;
                    }
                case EvolisPrinter.BarcodeRatio.R25: {
                        float narrow = 0.16933332F * ratioMultiplier;
                        float wide = 2.5f;
                        result = DataCarrierHelper.CalculateI2Of5BarcodeWidth(length, narrow, wide);
                        break;
                    }
                default: {
                        throw new InvalidOperationException("EvolisPrinter.BarcodeRatio not supported!");
                    }
            }

            return result;
        }

        internal static EvolisBarcodeBlock GetEvolisBarcodeBlock(byte[] barcodeData, BarcodePosition barcodePos, TicketPrinterCapabilities caps) {
            if (barcodeData == null) {
                throw new ArgumentNullException("barcodeData");
            }
            if (barcodeData.Length == 0) {
                throw new ArgumentException("barcodeData");
            }
            if (caps == null) {
                throw new ArgumentNullException("caps");
            }

            // Ratio R12 with multiplier 3 is used for every block, front or rear. The resulting
            // width is compared against barcodePos.Width below, so both must be in the same unit.
            EvolisBarcodeBlock result = null;
            EvolisPrinter.BarcodeRatio ratio = EvolisPrinter.BarcodeRatio.R12;
            int ratioMultiplier = 3;
            float barcodeWidth = CalculateI2Of5BarcodeWidth(barcodeData.Length, ratio, ratioMultiplier);

            if (barcodePos == null) {
                // Barcode on the rear side
                float barcodeHeight = barcodeWidth * caps.VerticalResolution / 25.4f;

                EvolisPrinter.Rotation dir = EvolisPrinter.Rotation.Rot90;
                float barcodePosX = 324f - barcodeHeight / 2;
                float barcodePosY = 140f;
                float barcodeLength = 118.11024f;

                // The point is built as (Y, X), not (X, Y). The height is the fixed length
                // 118.11024, rounded to 118.
                result = new EvolisBarcodeBlock() {
                    Data = Encoding.ASCII.GetString(barcodeData),
                    Position = new Point((int)Math.Round(barcodePosY, 0), (int)Math.Round(barcodePosX, 0)),
                    Direction = dir,
                    Ratio = ratio,
                    RatioMultiplier = ratioMultiplier,
                    Height = (int)Math.Round(barcodeLength, 0),
                };
            } else {
                // A position with PrintDirection None yields null, and SendBarcodeLayer then
                // queues nothing.
                if (barcodePos.PrintDirection != BarcodeDirection.Unknown) {
                    float barcodePosX;
                    float barcodePosY;

                    barcodePosX = barcodePos.X;
                    barcodePosY = barcodePos.Y;

                    // apply barcode alignment
                    if (barcodePos.Alignment != StringAlignment.Near) {
                        // when printing using landscape orientation, then apply also center alignment to compensate borders
                        if (barcodePos.Alignment == StringAlignment.Center) {
                            // Center shifts the start by half the free space (Width minus code
                            // width) along the print direction, and Far shifts it by all of it.
                            // Directions that run against the axis subtract instead of add, and
                            // Near leaves the position unchanged. A code wider than its box gives
                            // a negative shift. For example, Width 40 with a 30 mm code, centred
                            // from leading to trailing edge, moves X by 5.
                            if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                                barcodePosX = barcodePosX + (barcodePos.Width - barcodeWidth) / 2;
                            } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                                barcodePosX = barcodePosX - (barcodePos.Width - barcodeWidth) / 2;
                            } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                                barcodePosY = barcodePosY + (barcodePos.Width - barcodeWidth) / 2;
                            } else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                                barcodePosY = barcodePosY - (barcodePos.Width - barcodeWidth) / 2;
                            }
                        } else if (barcodePos.Alignment == StringAlignment.Far) {
                            if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                                barcodePosX = barcodePosX + (barcodePos.Width - barcodeWidth);
                            } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                                barcodePosX = barcodePosX - (barcodePos.Width - barcodeWidth);
                            } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                                barcodePosY = barcodePosY + (barcodePos.Width - barcodeWidth);
                            } else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                                barcodePosY = barcodePosY - (barcodePos.Width - barcodeWidth);
                            }
                        }
                    }

                    // The requested height is converted to dots with the vertical resolution. It
                    // becomes the block height and also moves the start point per direction below.
                    float barcodeHeight = barcodePos.Height;
                    float barcodePrintHeight = barcodeHeight * caps.VerticalResolution / 25.4f;

                    // The axes are swapped and Y is mirrored: printer X counts from 86.0213 minus
                    // the Y position, and printer Y is the X position, both converted from
                    // millimetres to dots. For example, Y = 10 at 300 dots per inch gives (86.0213
                    // - 10) * 11.811 = 897.9.
                    float printPosX = (86.0213f - barcodePosY) * (caps.HorizontalResolution / 25.4f);
                    float printPosY = barcodePosX * (caps.VerticalResolution / 25.4f);
                    EvolisPrinter.Rotation dir = EvolisPrinter.Rotation.Rot90;

                    // Each direction picks a rotation and moves the start point by the print
                    // height. Rot90 subtracts it from X, Rot270 adds it to X, Rot180 subtracts it
                    // from Y and Rot0 adds it to Y. Any other direction keeps the Rot90 default
                    // set above, with no height offset.
                    if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                        dir = EvolisPrinter.Rotation.Rot90;
                        printPosX = (86.0213f - barcodePosY) * (caps.HorizontalResolution / 25.4f);
                        printPosX -= barcodePrintHeight;
                        printPosY = barcodePosX * (caps.VerticalResolution / 25.4f);
                    } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                        dir = EvolisPrinter.Rotation.Rot270;
                        printPosX = (86.0213f - barcodePosY) * (caps.HorizontalResolution / 25.4f);
                        printPosX += barcodePrintHeight;
                        printPosY = barcodePosX * (caps.VerticalResolution / 25.4f);
                    } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                        dir = EvolisPrinter.Rotation.Rot180;
                        printPosX = (86.0213f - barcodePosY) * (caps.HorizontalResolution / 25.4f);
                        printPosY = barcodePosX * (caps.VerticalResolution / 25.4f);
                        printPosY -= barcodePrintHeight;
                    } else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                        dir = EvolisPrinter.Rotation.Rot0;
                        printPosX = (86.0213f - barcodePosY) * (caps.HorizontalResolution / 25.4f);
                        printPosY = barcodePosX * (caps.VerticalResolution / 25.4f);
                        printPosY += barcodePrintHeight;
                    }

                    // The physical offsets are applied crosswise: VerticalOffset to X and
                    // HorizontalOffset to Y. Each is truncated to whole dots before the final
                    // rounding, so 1 mm at 300 dots per inch shifts by 11 dots, not 11.8.
                    printPosX = printPosX - (int)(caps.VerticalOffset * caps.VerticalResolution / 25.4f);
                    printPosY = printPosY + (int)(caps.HorizontalOffset * caps.HorizontalResolution / 25.4f);

                    result = new EvolisBarcodeBlock() {
                        Data = Encoding.ASCII.GetString(barcodeData),
                        Position = new Point((int)Math.Round(printPosX, 0), (int)Math.Round(printPosY, 0)),
                        Height = (int)Math.Round(barcodePrintHeight, 0),
                        Ratio = ratio,
                        RatioMultiplier = ratioMultiplier,
                        Direction = dir,
                    };
                }
            }
            return result;
        }

        /// <summary>
        /// The percentage is scaled to tenths and truncated: 50 gives 5, 100 gives 10, 150 gives
        /// 15, and 99 gives 9, not 10.
        /// </summary>
        internal static int GetEvolisPrintContrast(float printIntensityPercent) {
            return (int)(10f * (printIntensityPercent / 100f));
        }

        /// <summary>
        /// Only Manual, Tray1 and Tray2 have their own feed types. Internal, External and every
        /// other position map to Automatic.
        /// </summary>
        internal static EvolisPrinter.FeedTicketType GetEvolisTicketPosition(TicketPosition ticketPosition) {
            EvolisPrinter.FeedTicketType result = EvolisPrinter.FeedTicketType.Automatic;
            if (ticketPosition == TicketPosition.Manual) { result = EvolisPrinter.FeedTicketType.Manual; }
            else if (ticketPosition == TicketPosition.Tray1) { result = EvolisPrinter.FeedTicketType.Feeder1; }
            else if (ticketPosition == TicketPosition.Tray2) { result = EvolisPrinter.FeedTicketType.Feeder2; }

            return result;
        }

        /// <summary>
        /// Only the trays select a feeder; every other position leaves the printer in automatic
        /// insert mode.
        /// </summary>
        internal static EvolisPrinter.TicketInsertMode GetEvolisTicketInsertMode(TicketPosition ticketPosition) {
            EvolisPrinter.TicketInsertMode result = EvolisPrinter.TicketInsertMode.Automatic;
            if (ticketPosition == TicketPosition.Tray1) { result = EvolisPrinter.TicketInsertMode.Feeder1; }
            else if (ticketPosition == TicketPosition.Tray2) { result = EvolisPrinter.TicketInsertMode.Feeder2; }

            return result;
        }

        /// <summary>
        /// Positions are flag values tested bitwise, so one entry combining several positions adds
        /// several read units, and the result is the union over all entries. A null or empty list
        /// throws.
        /// </summary>
        private static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions) {
            if (positions == null) {
                throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
            } else if (positions.Length == 0) {
                throw new ArgumentException("list of read/write positions must not be an empty list!", "positions");
            }

            Bll4.ReadUnit result = Bll4.ReadUnit.None;
            foreach(var position in positions) {
                if ((position & DataCarrierReadWritePosition.BarcodeScanner) != 0) {
                    result |= Bll4.ReadUnit.Barcode;
                }
                if ((position & DataCarrierReadWritePosition.InternalAntenna) != 0) {
                    result |= Bll4.ReadUnit.InternalAntenna;
                }
                if ((position & DataCarrierReadWritePosition.ExternalAntenna) != 0) {
                    result |= Bll4.ReadUnit.ExternalAntenna;
                }
            }
            return result;
        }

        #endregion

        #region Fields - Member

        protected override BaseDevice BaseDevice {
            get { return _theEvolisDevice; }
        }
        #endregion

        #region Constructors and Destructors

        private EvolisPrinterDeviceSO() { /*NOP*/ }

        /// <summary>
        /// The reader's Bll4 device instance is shared with the data carrier access.
        /// </summary>
        public EvolisPrinterDeviceSO(Communication evolisComm, Communication bll4Comm) {
            _theEvolisDevice = new EvolisPrinter(evolisComm);
            _theKDDuoDevice = new KeyDetectorDuo(bll4Comm);
            _bll4DataCarrierAccess = new Bll4DataCarrierAccess(this._theKDDuoDevice.Bll4Device);
        }

        /// <summary></summary>
        /// <param name="disposing">True, when called by dispose; False, when called by finalize.</param>
        protected override void Dispose(bool disposing) {
            try {
                if (!this.Disposed) {
                    if (disposing) {
                        // 1 - Shutdown the whole stuff, before you discard the device.
                        this.Shutdown();

                        // Incidents are cleared here without disappear events, unlike
                        // RemoveAllWarningIncidents and RemoveAllFaultIncidents.
                        this.ClearAllIncidents();

                        if (_theEvolisDevice != null) {
                            _theEvolisDevice.Dispose();
                            _theEvolisDevice = null;
                        }
                        if (_theKDDuoDevice != null) {
                            _theKDDuoDevice.Dispose();
                            _theKDDuoDevice = null;
                        }
                    }
                }
            } finally {
                // The base dispose runs even when shutdown or a device dispose throws.
                base.Dispose(disposing);
            }
        }
        #endregion

        #region Properties and Indexers

        public override bool IsValidDeviceComm(Communication comm) {
            return (comm is EvolisCommunication);
        }
        #endregion

        #region DeviceSO - Member

        /// <summary>
        /// Creates the string of the complete version and info string.
        /// </summary>
        /// <returns>The version string.</returns>
        protected override string CreateCompleteVersionString() {
            StringBuilder sb = new StringBuilder();
            sb.Append("Evolis: ");
            sb.Append(_theEvolisDevice.CompleteVersionString);
            sb.Append(Environment.NewLine);
            sb.Append("RFID: ");
            sb.Append(_theKDDuoDevice.CompleteVersionString);

            return sb.ToString();
        }

        /// <summary>
        /// Printer entries come first, then the reader's.
        /// </summary>
        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection() {
            List<SerialNumberInfo> result = new List<SerialNumberInfo>();
            result.AddRange(_theEvolisDevice.SerialNumberInfo);
            result.AddRange(_theKDDuoDevice.SerialNumberInfo);
            return result;
        }

        /// <summary>
        /// Gets the printer and RFID version info collection.
        /// </summary>
        /// <returns>The printer and RFID version info.</returns>
        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> result = new List<VersionInfo>();
            result.AddRange(_theEvolisDevice.VersionInfo);
            result.AddRange(_theKDDuoDevice.VersionInfo);
            return result;
        }

        protected override bool BaseDeviceIsAlive() {
            bool result = true;

            // While a production runs, the device is reported alive without querying it, so no
            // alive check sends commands between production steps.
            if (InProductionMode()) {
                Trace.Write("EvolisPrinterDeviceSO.BaseDeviceIsAlive() - ignored because a ticket production is running!!!", TraceLevel.Info, "Evolis", "CDL");
            } else {
                bool evolisIsAlive = true;
                // The printer counts as alive only if both feeder queries and their incident
                // handling finish; any exception marks it dead.
                try {
                    EvolisPrinter.FeederSensorResult stateOfWarningSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.WarningSensor);
                    HandleTicketFeederWarnings(stateOfWarningSensor);

                    EvolisPrinter.FeederSensorResult stateOfFinishSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
                    HandleTicketFeederFaults(stateOfFinishSensor);
                } catch {
                    evolisIsAlive = false;
                }

                bool kdDuoIsAlive = _theKDDuoDevice.IsAlive();

                // Offline faults are updated once per connection. After the first failed check,
                // handling stops, and the fault stays raised until OnDeviceConnected clears all
                // faults and enables handling again. While both devices answer, each check can
                // still remove an offline fault.
                if (_handleAliveFaults) {
                    HandleAliveFaults(evolisIsAlive, kdDuoIsAlive);

                    if (!evolisIsAlive || !kdDuoIsAlive) {
                        _handleAliveFaults = false;  // stop handling until next "reconnect"
                    }
                }

                // The device is alive only when both the printer and the reader are.
                result = (evolisIsAlive ? kdDuoIsAlive : false);
            }

            return result;
        }

        protected override void BaseDeviceConnect() {
            Trace.Write("EvolisPrinterDeviceSO.BaseDeviceConnect() entered", TraceLevel.Debug, "Evolis", "CDL");

            SerialProperties serProperties = _theKDDuoDevice.InnermostCommunication.GetProperties() as SerialProperties;
            // "(auto)" is replaced only when detection finds a port; otherwise the reader connects
            // with the name unchanged.
            if (serProperties != null && serProperties.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase)) {
                string portName = DeviceDetector.DetectKeyDetectorDuoDevicePort();
                if (!string.IsNullOrEmpty(portName)) {
                    serProperties.PortName = portName;
                    _theKDDuoDevice.Communication.InnerCommunication.ApplyProperties(serProperties);
                }
            }

            // The reader connects before the printer, and both are connected before
            // OnDeviceConnected queries the printer's feeder sensors.
            _theKDDuoDevice.Connect();
            _theEvolisDevice.Connect();
            OnDeviceConnected();	// queries state of Evolis and will generate incident messages for incorrect device state

            Trace.Write("EvolisPrinterDeviceSO.BaseDeviceConnect() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        protected override void BaseDeviceDisconnect() {
            Trace.Write("EvolisPrinterDeviceSO.BaseDeviceDisconnect() entered", TraceLevel.Debug, "Evolis", "CDL");

            // Alive fault handling is stopped before the devices go away, so the disconnect itself
            // raises no offline faults. The printer disconnects before the reader, the reverse of
            // the connect order.
            OnDeviceDisconnecting();
            _theEvolisDevice.Disconnect();
            _theKDDuoDevice.Disconnect();

            Trace.Write("EvolisPrinterDeviceSO.BaseDeviceDisconnect() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        protected override void OnDeviceDisconnecting() {
            Trace.Write("EvolisPrinterDeviceSO.OnDeviceDisconnecting() entered", TraceLevel.Debug, "Evolis", "CDL");

            _handleAliveFaults = false;        // stop handling until next "reconnect"
            base.OnDeviceDisconnecting();

            Trace.Write("EvolisPrinterDeviceSO.OnDeviceDisconnecting() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        protected override void OnDeviceConnected() {
            Trace.Write("EvolisPrinterDeviceSO.OnDeviceConnected() entered", TraceLevel.Debug, "Evolis", "CDL");

            base.OnDeviceConnected();
            // All incidents are dropped with disappear events and then rebuilt from the sensors,
            // so feeder incidents from a previous connection do not survive.
            this.RemoveAllWarningIncidents();
            this.RemoveAllFaultIncidents();

            // In download state the sensors are not queried, and alive fault handling stays off.
            if (_theEvolisDevice.DeviceState != DeviceState.Download) {
                // Warnings and faults are updated under one lock, so no other incident update runs
                // in between. The handlers lock the same object again, which a monitor allows on
                // the same thread.
                lock (_incidentsSynchronizer) {
                    EvolisPrinter.FeederSensorResult stateOfWarningSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.WarningSensor);
                    HandleTicketFeederWarnings(stateOfWarningSensor);

                    EvolisPrinter.FeederSensorResult stateOfFinishSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
                    HandleTicketFeederFaults(stateOfFinishSensor);
                }

                _handleAliveFaults = true;  // Start handling after connect
            }

            Trace.Write("EvolisPrinterDeviceSO.OnDeviceConnected() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        protected override void OnDeviceInitialized() {
            Trace.Write("EvolisPrinterDeviceSO.OnDeviceInitialized() entered", TraceLevel.Debug, "Evolis", "CDL");

            base.OnDeviceInitialized();

            if (_theEvolisDevice.DeviceState != DeviceState.Download) {
                // Feeder 1 insert with automatic eject is the default. Any card left inside is
                // then sent to the reject box, with errors suppressed so initialization continues.
                this._theEvolisDevice.SetTicketInsertAndEjectMode(EvolisPrinter.TicketInsertMode.Feeder1, EvolisPrinter.TicketEjectMode.Automatic);
                this.DiscardTicket(TicketPosition.Retract, true);
            }

            Trace.Write("EvolisPrinterDeviceSO.OnDeviceInitialized() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        private EvolisPrinterConfig MyActiveConfig => (EvolisPrinterConfig)ActiveConfig;

        protected override void ApplyConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config", "config must not be a null isntance");
            }
            EvolisPrinterConfig evConfig = config as EvolisPrinterConfig;
            if (evConfig == null) {
                throw new ArgumentException("Specified configuration must be of type EvolisPrinterConfig", "config");
            }

            // During a firmware update the configuration is ignored entirely, including the base
            // handling.
            if (_theEvolisDevice.DeviceState == DeviceState.Download) {
                // ignore configuration during firmware update
                return;
            }

            Trace.Write("EvolisPrinterDeviceSO.ApplyConfig() entered", TraceLevel.Debug, "Evolis", "CDL");

            base.ApplyConfig(config);

            // Ribbon, contrast and luminosity are reset first, and then the contrast from
            // PrintIntensityPercent is set; for example, 120 percent gives 12.
            _theEvolisDevice.SetRibbonType(EvolisPrinter.RibbonType.MonochromeBlack);
            _theEvolisDevice.ResetPrintContrast(EvolisPrinter.PrintColor.Black);
            _theEvolisDevice.ResetPrintLuminosity(EvolisPrinter.PrintColor.Black);

            int printContrastBlackValue = GetEvolisPrintContrast(evConfig.PrintIntensityPercent);
            _theEvolisDevice.SetPrintContrast(EvolisPrinter.PrintColor.Black, printContrastBlackValue);

            // Smart Card Contact Station Offset (only needed, when using an Evolis Quantum printer!) (device port moves a litle longer)
            int smartCardReaderOffset = _theEvolisDevice.GetSmartCardOffsetPosition();
            Trace.Write("EvolisPrinterDeviceSO.ApplyConfig() - 'smart card offset position' is " + smartCardReaderOffset, TraceLevel.Debug, "Evolis", "CDL");
            // Only Quantum printers get the offset forced to 1500. Other types keep the offset
            // read above, which is only traced.
            if (_theEvolisDevice.EvolisType == EvolisPrinter.EvolisPrinterType.Quantum) {
                int newSmartCardReaderOffset = 1500;
                _theEvolisDevice.SetSmartCardOffsetPosition(newSmartCardReaderOffset);
                Trace.Write("EvolisPrinterDeviceSO.ApplyConfig() - 'smart card offset position' changed to " + newSmartCardReaderOffset, TraceLevel.Debug, "Evolis", "CDL");
            }

            // Check bootkernel - assumption: only bootkernel is too small for BLL4 commands!!!
            if (_theKDDuoDevice.BootKernel) {
                Trace.Write("EvolisPrinterDeviceSO.ApplyConfig() - kd duo is in boot kernel mode!", TraceLevel.Warning, "Evolis", "CDL");
            } else {
                DeviceHelper.CheckAndUpdatePermissionTable(evConfig, this._theKDDuoDevice.Bll4Device, this._theKDDuoDevice.SerialNumber);
                DeviceHelper.CheckAndUpdateChipIdCollection(evConfig, this._theKDDuoDevice.Bll4Device);
            }

            Trace.Write("EvolisPrinterDeviceSO.ApplyConfig() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        #endregion

        #region DeviceSO - Capability - Member

        protected override DeviceCapabilities CreateDeviceCapabilities() {
            Trace.Write("EvolisPrinterDeviceSO.CreateDeviceCapabilities() entered", TraceLevel.Debug, "Evolis", "CDL");

            var result = new DeviceCapabilities();

            // An unreachable printer, or one in download state, yields empty capabilities. IsAlive
            // here queries the printer.
            if (_theEvolisDevice.IsAlive() && (_theEvolisDevice.DeviceState != DeviceState.Download)) {
                // Device FUNCTIONS (reading)
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.Receipt);
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);

                // Device Functions (printing)
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.BonCard);
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.Receipt);
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);

                // Device equipment
                DeviceEquipment equipment = DeviceEquipment.None;
                equipment |= DeviceEquipment.KeycardReader;
                equipment |= DeviceEquipment.SwatchReader;
                equipment |= DeviceEquipment.PrintHead;
                equipment |= DeviceEquipment.Tray;
                result.Equipment = equipment;

                // Printer trays
                TrayEquipment trayEquipment = TrayEquipment.None;
                trayEquipment |= TrayEquipment.Tray1;
                trayEquipment |= TrayEquipment.Tray2;
                result.TrayEquipment = trayEquipment;

                // Printer tray count
                result.TrayCount = 2;

                // Ticket feed source positions supported
                List<TicketPosition> feedPos = new List<TicketPosition>();
                // Internal is not listed as a feed position. InitProduction and ReadTicket allow
                // it separately; ReadDataCarrier with feed parameters does not.
                feedPos.Add(TicketPosition.Tray1);
                feedPos.Add(TicketPosition.Tray2);
                feedPos.Add(TicketPosition.Manual);
                feedPos.Add(TicketPosition.External);
                result.TicketFeedPositions = feedPos;

                // Ticket eject destination positions supported
                List<TicketPosition> ejectPos = new List<TicketPosition>();
                ejectPos.Add(TicketPosition.FrontTray);
                ejectPos.Add(TicketPosition.Retract);
                result.TicketEjectPositions = ejectPos;

                // Printing capabilities
                result.PrintingCaps = CreateTicketPrinterCapabilities();
            }

            Trace.Write("EvolisPrinterDeviceSO.CreateDeviceCapabilities() finished", TraceLevel.Debug, "Evolis", "CDL");
            return result;
        }

        private TicketPrinterCapabilities CreateTicketPrinterCapabilities() {
            // The allowed intensity range of 50 to 150 percent maps to printer contrast 5 to 15
            // through GetEvolisPrintContrast.
            return new TicketPrinterCapabilities {
                BitsPerPixel = _theEvolisDevice.BitsPerPixel,
                Width = _theEvolisDevice.Width,
                Height = _theEvolisDevice.Height,
                HorizontalResolution = _theEvolisDevice.HorizontalResolution,
                VerticalResolution = _theEvolisDevice.VerticalResolution,
                HorizontalOffset = _theEvolisDevice.PhysicalOffset.X,
                VerticalOffset = _theEvolisDevice.PhysicalOffset.Y,
                // the EvolisPrinter class uses a value range from 0.0 to 100.0 for the parameter 'intensityPercent'
                ValidPrintIntensities = new Range<float>(low: 50.0f, high: 150.0f),
                ValidEraseIntensities = new Range<float>(low: 50.0f, high: 150.0f)
            };
        }
        #endregion

        #region IDataCarrierReader-Impl

        /// <summary>
        /// The do-while runs at least once, even with a zero timeout, and the external antenna is
        /// checked first. When the internal antenna is requested, one pass decides the result. A
        /// card present at the antenna returns Internal. So does a card in print position, after it
        /// is moved to the smart card station. Otherwise the scan stops at once with None. Barcode
        /// is considered only when Internal is not requested. Only an external-only request keeps
        /// polling every 33 ms until the timeout.
        /// </summary>
        private Bll4.ReadUnit AutoScan3(Bll4.ReadUnit readUnit, int timeout) {
            Bll4.ReadUnit result = Bll4.ReadUnit.None;

            DateTime startTime = DateTime.Now;
            do {
                // First examine whether a Mifare read unit ist integrated
                if (((readUnit & Bll4.ReadUnit.ExternalAntenna) != 0)
                 && _bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
                    // Data carrier recognized at external antenna position
                    result = Bll4.ReadUnit.ExternalAntenna;
                    break;
                }
                if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0) {
                    // Check internal antenna first
                    if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.Internal)) {
                        // Data carrier recognized at print position
                        result = Bll4.ReadUnit.Internal;
                        break;
                    } else if (_theEvolisDevice.IsTicketInPrintPosition()) {
                        // Data carrier in print position, but not at internal antenna
                        _theEvolisDevice.FeedToSmartCardContactStation();
                        Thread.Sleep(150);

                        // Internal is returned without checking for the card again at the smart
                        // card station.
                        result = Bll4.ReadUnit.Internal;
                        break;
                    } else {
                        // Do not check the feeder for printhead feeding (as opposed to the other Evolis printer handling).
                        // If there is a card at the lifter, the BLL4 will always return ErrorCode -1.
                        break;
                    }
                } else if ((readUnit & Bll4.ReadUnit.Barcode) != 0) {
                    if (_theEvolisDevice.IsTicketInPrintPosition()) {
                        // Try reading barcode
                        result = Bll4.ReadUnit.Barcode;
                        break;
                    } else {
                        break;
                    }
                } else {
                    Thread.Sleep(33);
                }
            } while (!TimeHelper.IsTimeExpired(startTime, timeout));

            return result;
        }

        /// <summary>
        /// This works like the overload without a feed position, with one addition. When nothing is
        /// found and a tray is the feed position, a card is fed from that tray and moved to the
        /// smart card station. Manual and automatic feed types feed nothing, and the checks repeat
        /// every 33 ms until the timeout.
        /// </summary>
        private Bll4.ReadUnit AutoScan3(EvolisPrinter.FeedTicketType feedPos, Bll4.ReadUnit readUnit, int timeout) {
            Bll4.ReadUnit result = Bll4.ReadUnit.None;

            DateTime startTime = DateTime.Now;
            do {
                // First examine whether a Mifare read unit ist integrated
                if (((readUnit & Bll4.ReadUnit.ExternalAntenna) != 0)
                 && _bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
                    // Data carrier recognized at external antenna position
                    result = Bll4.ReadUnit.ExternalAntenna;
                    break;
                }

                if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0) {
                    // Check internal antenna first
                    if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.Internal)) {
                        // Data carrier recognized at print position
                        result = Bll4.ReadUnit.Internal;
                        break;
                    } else if (_theEvolisDevice.IsTicketInPrintPosition()) {
                        // Data carrier in print position, but not at internal antenna
                        _theEvolisDevice.FeedToSmartCardContactStation();
                        Thread.Sleep(150);

                        result = Bll4.ReadUnit.Internal;
                        break;
                    } else if (feedPos == EvolisPrinter.FeedTicketType.Feeder1 || feedPos == EvolisPrinter.FeedTicketType.Feeder2) {
                        // Feed from printer feeder
                        _theEvolisDevice.FeedTicket(feedPos);
                        _theEvolisDevice.FeedToSmartCardContactStation();
                        Thread.Sleep(150);

                        result = Bll4.ReadUnit.Internal;
                        break;
                    }
                }

                // With a tray feed position this branch is reached only when Internal is not
                // requested, since the internal branch would already have fed and returned. The
                // feed here does not move the card to the smart card station.
                if ((readUnit & Bll4.ReadUnit.Barcode) != 0) {
                    if (_theEvolisDevice.IsTicketInPrintPosition()) {
                        // Try reading barcode
                        result = Bll4.ReadUnit.Barcode;
                        break;
                    } else if (feedPos == EvolisPrinter.FeedTicketType.Feeder1 || feedPos == EvolisPrinter.FeedTicketType.Feeder2) {
                        _theEvolisDevice.FeedTicket(feedPos);
                        result = Bll4.ReadUnit.Barcode;
                        break;
                    }
                }

                Thread.Sleep(33);
            } while (!TimeHelper.IsTimeExpired(startTime, timeout));

            return result;
        }

        #endregion

        #region IDataCarrierReader - Member

        /// <summary>
        /// Paper and CombiCard are read at the internal antenna; any other media gets an empty
        /// array.
        /// </summary>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType) {
            var result = new DataCarrierReadWritePosition[] { };

            switch (ticketMediaType) {
                case TicketMediaType.Receipt:
                case TicketMediaType.KeyCard:
                    result = new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.InternalAntenna };
                    break;
            }

            return result;
        }

        /// <summary>
        /// This overload reads without feeding, so only a card already at an antenna or in print
        /// position is found. After a successful read the card is ejected to the front tray if
        /// requested, and errors of that eject leave unwrapped. Only Bll4 errors are translated
        /// here.
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout) {
            if (readParams == null) {
                throw new ArgumentNullException("readParams");
            }
            if (readParams.Technology == DataCarrierTechnology.None) {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }
            if (readParams.ReadPositions == null || readParams.ReadPositions.Length == 0) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "antenna must be defined");
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadDataCarrier() entered", TraceLevel.Debug, "Evolis", "CDL");

            var result = new DataCarrierReadResult();
            // This stays None until the scan returns, so a Bll4 error before or during the scan is
            // treated as a card inside the printer and triggers the recovery feed.
            Bll4.ReadUnit bll4ReadUnit = Bll4.ReadUnit.None;

            try {
                // Read options
                Bll4.ReadUnit readUnit = GetBll4ReadUnit(readParams.ReadPositions);

                // Read data carrier at once
                bll4ReadUnit = AutoScan3(readUnit, timeout);
                // NoTicket is a DeviceException and passes the Bll4 catch below unchanged.
                if (bll4ReadUnit == Bll4.ReadUnit.None) {
                    // external antenna must not be null!
                    throw new DeviceException(DeviceErrorCode.NoTicket);
                }

                DataCarrier dataCarrier = null;
                int retriesOnError = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly) {
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);

                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(bll4ReadUnit, secureFlags, retriesOnError);
                } else {
                    Bll4.Technology bll4Technology = Bll4DataCarrierAccess.CreateBll4TechnologyFlags(readParams.Technology);
                    Bll4.ReadFlags readFlags = Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);

                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(
                        bll4Technology, bll4ReadUnit, readFlags, secureFlags, retriesOnError);
                }

                if (dataCarrier == null) {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                } else {
                    result.AssignDataCarrier(dataCarrier);

                    if (readParams.Eject) {
                        this.Eject();
                    }
                }
            } catch (Bll4DeviceException ex) {
                if ((bll4ReadUnit & Bll4.ReadUnit.ExternalAntenna) == 0) {
                    // something went wrong after the ticket was lifted into the print position
                    // => tell printer to use automatic feed command
                    try {_theEvolisDevice.FeedTicket();} catch {};
                }
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadDataCarrier() finished", TraceLevel.Debug, "Evolis", "CDL");
            return result;
        }

        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            if (feedParams == null) {
                throw new ArgumentNullException("feedParams");
            }
            if (readParams == null) {
                throw new ArgumentNullException("readParams");
            }
            if (readParams.Technology == DataCarrierTechnology.None) {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }
            // Unlike InitProduction and ReadTicket, Internal is not accepted here, because the
            // capability list does not contain it.
            if (!Capabilities.TicketFeedPositions.Contains(feedParams.FeedPosition)) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "invalid feed position");
            }
            if (readParams.ReadPositions == null || readParams.ReadPositions.Length == 0) {
                throw new DeviceException(DeviceErrorCode.DeviceError, "antenna must be defined");
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadDataCarrier() entered", TraceLevel.Debug, "Evolis", "CDL");

            var result = new DataCarrierReadResult();
            Bll4.ReadUnit bll4ReadUnit = Bll4.ReadUnit.None;

            try {
                // Where to feed ticket from (tray, manual feeding, external antenna)?
                EvolisPrinter.FeedTicketType feedPos = GetEvolisTicketPosition(feedParams.FeedPosition);

                // Read options
                Bll4.ReadUnit readUnit = GetBll4ReadUnit(readParams.ReadPositions);

                // Read data carrier at once
                bll4ReadUnit = AutoScan3(feedPos, readUnit, timeout);

                if (bll4ReadUnit == Bll4.ReadUnit.None) {
                    // external antenna must not be null!
                    throw new DeviceException(DeviceErrorCode.NoTicket);
                }

                DataCarrier dataCarrier = null;
                int retriesOnError = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly) {
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(bll4ReadUnit, secureFlags, retriesOnError);
                } else {
                    Bll4.Technology bll4Technology = Bll4DataCarrierAccess.CreateBll4TechnologyFlags(readParams.Technology);
                    Bll4.ReadFlags readFlags = Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);

                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(
                        bll4Technology, bll4ReadUnit, readFlags, secureFlags, retriesOnError);
                }

                if (dataCarrier == null) {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                } else {
                    result.AssignDataCarrier(dataCarrier);

                    if (readParams.Eject) {
                        this.Eject();
                    }
                }
            } catch(Bll4DeviceException ex) {
                if ((bll4ReadUnit & Bll4.ReadUnit.ExternalAntenna) == 0) {
                    // something went wrong after the ticket was lifted into the print position
                    // => tell printer to use automatic feed command
                    try {_theEvolisDevice.FeedTicket();} catch {};
                }
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            } catch (EvolisPrinterException ex) {
                if (ex.EvolisPrinterError == EvolisPrinterError.FEEDER_EMPTY || ex.EvolisPrinterError == EvolisPrinterError.CARD_JAM) {
                    throw new DeviceException(DeviceErrorCode.DeviceOutOfPaper, ex);
                } else {
                    throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
                }
            } finally {
                // After every read, successful or not, the feeder incidents are refreshed if the
                // printer answers. Errors here are swallowed, so they never replace the read
                // result or the original exception.
                if (_theEvolisDevice.IsAlive()) {
                    // get status after operation
                    try {
                        EvolisPrinter.FeederSensorResult stateOfWarningSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.WarningSensor);
                        HandleTicketFeederWarnings(stateOfWarningSensor);
                    } catch {}

                    try {
                        EvolisPrinter.FeederSensorResult stateOfFinishSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
                        HandleTicketFeederFaults(stateOfFinishSensor);
                    } catch{}
                }
            }

            Trace.Write("EvolisPrinterDeviceSO.ReadDataCarrier() finished", TraceLevel.Debug, "Evolis", "CDL");
            return result;
        }

        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds {
            get { return _theKDDuoDevice.Bll4Device.EnabledChipIds; }
        }

        /// <summary>Checks RFID on complete track for physical access.</summary>
        /// <param name="position">The position/location for RFID transmitter, e.g. "Internal", "External".</param>
        /// <returns>True - RD is present at the media in the track; False - otherwise.</returns>
        /// <remarks>
        /// The device (reader component) must be able to provide this service in any operational state BUT NOT in DISABLED!
        /// E.g. the latch ticket device will switch from the LATCH op. mode to IDLE-RUN
        ///      in order to provide this service WITHOUT suppressing the SCP op. mode - otherwise nothing was read!
        /// This service is only allowed to run for a limited time (e.g. 1 second or only until the first
        ///      read success is achieved) in order to avoid high power dissipation.
        /// </remarks>
        /// <example>
        /// Typical functional example: the gatemaster's BLL chip boot-up.
        /// </example>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna) {
            bool result = false;

            // The position is converted by KeyDetectorDuoDeviceSO.GetBll4ReadUnit, not by the
            // helper in this class.
            Bll4.ReadUnit readUnit = KeyDetectorDuoDeviceSO.GetBll4ReadUnit(new DataCarrierReadWritePosition[] { antenna });

            // Check Present State
            result = _bll4DataCarrierAccess.IsDataCarrierPresent(readUnit);

            return result;
        }
        #endregion

        #region ITicketPrinter-Member

        /// <summary>Clears the bitmap used for printing.</summary>
        public void ClearPrintBuffer()  {
            _theEvolisDevice.ClearBitmap(EvolisPrinter.PrintColor.All);
        }

        /// <summary>Updates the bitmap used for printing, using the supplied bitmap.</summary>
        /// <param name="imprint">Bitmap to use for all printing.</param>
        public void UpdatePrintBuffer(Bitmap imprint) {
            DeviceHelper.DitherBitmap(imprint);
            DeviceHelper.RotateImage(imprint);
            _theEvolisDevice.SetPrintBuffer(EvolisPrinter.PrintColor.Black, imprint);
        }

        /// <summary>Prints ticket with current data in bitmap buffers.</summary>
        /// <param name="printParams">Specifies the printing parameters.</param>
        /// <returns>Information about the print process.</returns>
        public TicketPrintResult PrintTicket(TicketPrintParams printParams) {
            var result = new TicketPrintResult();

            this.PrintTicketImpl(printParams);

            // The card is ejected only after printing, once the contrast has been restored.
            if (printParams.Eject) {
                this._theEvolisDevice.EjectTicketToFront();
                result.Ejected = true;
            }

            return result;
        }

        private void PrintTicketImpl(TicketPrintParams printParams) {
            // Get current (internal) print intensity
            int previousIntensity = _theEvolisDevice.GetPrintContrast(EvolisPrinter.PrintColor.Black);
            try {
                int printContrastBlackValue = GetEvolisPrintContrast(printParams.PrintIntensity ?? MyActiveConfig.PrintIntensityPercent);
                _theEvolisDevice.SetPrintContrast(EvolisPrinter.PrintColor.Black, printContrastBlackValue);
                _theEvolisDevice.PrintLayer(EvolisPrinter.PrintColor.Black);
            } finally {
                // Reset (internal) print intensity
               _theEvolisDevice.SetPrintContrast(EvolisPrinter.PrintColor.Black, previousIntensity);
            }
        }
        #endregion

        #region ITicketTransporter-Member

        #region Paramterless/Default

        /// <summary>Position of the default eject location for tickets. This is also the default device behavior.</summary>
        public TicketPosition DefaultEjectPosition {
            get {
                return TicketPosition.FrontTray;
            }
        }

        /// <summary>Gets the available positions of the device.</summary>
        public TicketPosition[] AvailablePositions {
            get {
                var result = new TicketPosition[] {
                    TicketPosition.FrontTray,
                    TicketPosition.Manual,
                    TicketPosition.Internal,
                    TicketPosition.External,
                    TicketPosition.Tray1,
                    TicketPosition.Tray2,
                };
                return result;
            }
        }
        #endregion

        /// <summary>Gets the supported source and/or destination positions.</summary>
        public TicketPosition[] SupportedTicketPositions {
            get {
                // Supported ticket feed source position(s)
                return new TicketPosition[] {
                    TicketPosition.Internal,
                    TicketPosition.Tray1,
                    TicketPosition.Tray2,
                };
            }
        }

        /// <summary>Feed ticket to selway (printer module).</summary>
        /// <param name="source">Ticket source like hopper or feeder position.</param>
        public void Feed(TicketPosition source) {
            Trace.Write("EvolisPrinterDeviceSO.Feed() entered", TraceLevel.Debug, "Evolis", "CDL");

            // Only the two trays can be fed; any other source raises MessageInvalidParameter.
            switch (source) {
                case TicketPosition.Tray1:
                    _theEvolisDevice.FeedTicket(EvolisPrinter.FeedTicketType.Feeder1);
                    break;
                case TicketPosition.Tray2:
                    _theEvolisDevice.FeedTicket(EvolisPrinter.FeedTicketType.Feeder2);
                    break;
                default:
                    throw new DeviceException(DeviceErrorCode.MessageInvalidParameter, string.Format(CultureInfo.InvariantCulture, "Feed ticket: invalid source {0} ", source));   // DECIDED against Trc-Msg-Id= TraceMessages.Device.DeviceXInvalidParameterY
            }

            // handle sensors
            EvolisPrinter.FeederSensorResult stateOfWarningSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.WarningSensor);
            // After each feed, both sensors are read so the low and empty incidents follow the
            // tray state. Sensor errors propagate to the caller.
            HandleTicketFeederWarnings(stateOfWarningSensor);

            EvolisPrinter.FeederSensorResult stateOfFinishSensor = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
            HandleTicketFeederFaults(stateOfFinishSensor);

            Trace.Write("EvolisPrinterDeviceSO.Feed() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        private void RemoveAllWarningIncidents() {
            lock (_incidentsSynchronizer) {
                // A copy is iterated because the list is changed inside the loop.
                Warning[] arr = _warnings.ToArray();
                foreach (Warning incident in arr) {
                    _warnings.Remove(incident);
                    OnWarningDisappeared(new IncidentEventArgs<Warning>(incident));
                }
            }
        }
        private void RemoveAllFaultIncidents() {
            lock (_incidentsSynchronizer) {
                Fault[] arr = _faults.ToArray();
                foreach (Fault incident in arr) {
                    _faults.Remove(incident);
                    OnFaultDisappeared(new IncidentEventArgs<Fault>(incident));
                }
            }
        }

        /// <summary>Handles the ticket feeder warnings.</summary>
        /// <param name="result">The feeder sensor result.</param>
        private void HandleTicketFeederWarnings(EvolisPrinter.FeederSensorResult result) {
            // A set bit raises the warning once, and a clear bit removes it, so repeated polls
            // raise events only on changes. Contains and Remove get a fresh instance, so they
            // match only if warnings with the same code compare equal.
            lock (_incidentsSynchronizer) {
                // Feeder 1
                if (((result & EvolisPrinter.FeederSensorResult.Feeder1) != 0)) {
                    // TERMINAL_01_AUTO_FEEDER_LOW
                    EvolisPrinterWarning warning = new EvolisPrinterWarning(EvolisPrinterWarningCode.Feeder1Low);
                    if (!_warnings.Contains(warning)) {
                        _warnings.Add(warning);
                        OnWarningAppeared(new IncidentEventArgs<Warning>(warning));
                    }
                } else {
                    EvolisPrinterWarning warning = new EvolisPrinterWarning(EvolisPrinterWarningCode.Feeder1Low);
                    if (_warnings.Contains(warning)) {
                        _warnings.Remove(warning);
                        OnWarningDisappeared(new IncidentEventArgs<Warning>(warning));
                    }
                }

                // Feeder 2
                if (((result & EvolisPrinter.FeederSensorResult.Feeder2) != 0)) {
                    // TERMINAL_01_AUTO_FEEDER_LOW
                    EvolisPrinterWarning warning = new EvolisPrinterWarning(EvolisPrinterWarningCode.Feeder2Low);
                    if (!_warnings.Contains(warning)) {
                        _warnings.Add(warning);
                        OnWarningAppeared(new IncidentEventArgs<Warning>(warning));
                    }
                } else {
                    EvolisPrinterWarning warning = new EvolisPrinterWarning(EvolisPrinterWarningCode.Feeder2Low);
                    if (_warnings.Contains(warning)) {
                        _warnings.Remove(warning);
                        OnWarningDisappeared(new IncidentEventArgs<Warning>(warning));
                    }
                }
            }
        }

        /// <summary>Handles the ticket feeder faults.</summary>
        /// <param name="result">The feeder sensor result.</param>
        private void HandleTicketFeederFaults(EvolisPrinter.FeederSensorResult result) {
            // Faults follow the same pattern, fed from the finish sensor. A set bit means the tray
            // is empty, which IsTicketInPosition reads as no card in that tray.
            lock (_incidentsSynchronizer) {
                // Feeder 1
                if (((result & EvolisPrinter.FeederSensorResult.Feeder1) != 0)) {
                    // TERMINAL_01_AUTO_FEEDER_EMPTY
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.Feeder1Empty);
                    if (!_faults.Contains(fault)) {
                        _faults.Add(fault);
                        OnFaultAppeared(new IncidentEventArgs<Fault>(fault));
                    }
                } else {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.Feeder1Empty);
                    if (_faults.Contains(fault)) {
                        _faults.Remove(fault);
                        OnFaultDisappeared(new IncidentEventArgs<Fault>(fault));
                    }
                }

                // Feeder 2
                if (((result & EvolisPrinter.FeederSensorResult.Feeder2) != 0)) {
                    // TERMINAL_01_AUTO_FEEDER_EMPTY
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.Feeder2Empty);
                    if (!_faults.Contains(fault)) {
                        _faults.Add(fault);
                        OnFaultAppeared(new IncidentEventArgs<Fault>(fault));
                    }
                } else {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.Feeder2Empty);
                    if (_faults.Contains(fault)) {
                        _faults.Remove(fault);
                        OnFaultDisappeared(new IncidentEventArgs<Fault>(fault));
                    }
                }
            }
        }

        /// <summary>
        /// The offline fault of each device is added once when it stops answering and removed when
        /// it answers again.
        /// </summary>
        private void HandleAliveFaults(bool evolisIsAlive, bool kdDuoIsAlive) {
            lock (_incidentsSynchronizer) {
                // Printer is not alive
                if (evolisIsAlive) {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.EvolisPrinterOffline);
                    if (_faults.Contains(fault)) {
                        _faults.Remove(fault);
                        OnFaultDisappeared(new IncidentEventArgs<Fault>(fault));
                    }
                } else {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.EvolisPrinterOffline);
                    if (!_faults.Contains(fault)) {
                        _faults.Add(fault);
                        OnFaultAppeared(new IncidentEventArgs<Fault>(fault));
                    }
                }
                // RFID is not alive
                if (kdDuoIsAlive) {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.KeyDetectorDuoOffline);
                    if (_faults.Contains(fault)) {
                        _faults.Remove(fault);
                        OnFaultDisappeared(new IncidentEventArgs<Fault>(fault));
                    }
                } else {
                    EvolisPrinterFault fault = new EvolisPrinterFault(EvolisPrinterFaultCode.KeyDetectorDuoOffline);
                    if (!_faults.Contains(fault)) {
                        _faults.Add(fault);
                        OnFaultAppeared(new IncidentEventArgs<Fault>(fault));
                    }
                }
            }
        }

        #region TicketTransporter - Paramter-Member

        /// <summary>Feed ticket to selway (printer module).</summary>
        /// <param name="source">Ticket source like hopper or feeder position.</param>
        /// <param name="timeout">Timeout for operation.</param>
        public void Feed(TicketPosition source, int timeout) {
            this.Feed(source);
        }
        /// <summary>Feed ticket with parameters.</summary>
        /// <param name="feedParams">Specifies the feed parameter.</param>
        public void Feed(TicketFeedParams feedParams) {
            this.Feed(feedParams.FeedPosition);
        }

        public void Eject() {
            this.Eject(this.DefaultEjectPosition);
        }

        /// <summary>Eject ticket from selway to dedicated position.</summary>
        /// <param name="destination">Ticket destination where it should eject too. E.g. hopper or retract box.</param>
        public void Eject(TicketPosition destination) {
            Trace.Write("EvolisPrinterDeviceSO.Eject() entered", TraceLevel.Debug, "Evolis", "CDL");

            try {
                switch (destination) {
                    // Manual is ejected to the front, the same as FrontTray.
                    case TicketPosition.Manual:
                    case TicketPosition.FrontTray:
                        _theEvolisDevice.EjectTicketToFront();
                        break;

                    case TicketPosition.Retract:
                        _theEvolisDevice.EjectTicketToRejectBox();
                        break;

                    default:
                        throw new DeviceException(DeviceErrorCode.DeviceError, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid destination {0} ", destination));   // DECIDED against Trc-Msg-Id= TraceMessages.Device.DeviceXInvalidParameterY
                }
            } catch (EvolisPrinterException ex) {
                // Only printer exceptions become TicketEjectError; an invalid destination remains
                // a DeviceError.
                throw new DeviceException(DeviceErrorCode.TicketEjectError, ex);
            }

            // ensure eject
            if (_theEvolisDevice.IsTicketInPrintPosition()) {
                // A card still in print position after the command counts as a failed eject.
                throw new DeviceException(DeviceErrorCode.TicketEjectError);
            }

            Trace.Write("EvolisPrinterDeviceSO.Eject() finished", TraceLevel.Debug, "Evolis", "CDL");
        }

        /// <summary>Eject ticket to specific destination.</summary>
        /// <param name="ejectParams">Specifies the eject parameter.</param>
        public void Eject(TicketEjectParams ejectParams) {
            this.Eject(this.DefaultEjectPosition);
        }
        #endregion

        /// <summary>Checks current ticket position (e.g. at external or internal opening).</summary>
        /// <param name="position">Requested position of a ticket.</param>
        /// <returns><c>true</c> if ticket is present at the opening, otherwise <c>false</c>.</returns>
        public bool IsTicketInPosition(TicketPosition position) {
            bool result = false;
            switch (position) {
                // A tray counts as holding a card while its finish-sensor bit is clear.
                case TicketPosition.Tray1: {
                        EvolisPrinter.FeederSensorResult status = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
                        result = ((status & EvolisPrinter.FeederSensorResult.Feeder1) == 0);
                    }
                    break;

                case TicketPosition.Tray2: {
                        EvolisPrinter.FeederSensorResult status = _theEvolisDevice.GetFeederStatus(EvolisPrinter.FeederSensor.FinishSensor);
                        result = ((status & EvolisPrinter.FeederSensorResult.Feeder2) == 0);
                    }
                    break;

                // Internal is true if the printer sees a card in print position or the reader
                // detects one at the internal antenna, checked in that order.
                case TicketPosition.Internal:
                    result = _theEvolisDevice.IsTicketInPrintPosition()
                        || _theKDDuoDevice.Bll4Device.IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna);
                    break;

                // Other positions, such as FrontTray or External, always give false.
                default:
                    result = false;
                    break;
            }

            return result;
        }

        /// <summary>Checks current ticket position (e.g. at external or internal opening) and suppress exceptions (result will be <c>false</c>).</summary>
        /// <param name="position">Requested position of a ticket.</param>
        /// <param name="suppressException">Indicates to suppress exceptions like <see cref="DeviceException"/>.</param>
        /// <returns>
        /// <c>true</c> if ticket is present at the opening, otherwise <c>false</c>.
        /// In case of an exception and <paramref name="suppressException"/> equals <c>true</c>, then the returned value is <c>false</c>.
        /// </returns>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException) {
            bool result = false;
            try {
                // Only DeviceExceptions are suppressed; other exceptions always pass.
                result = this.IsTicketInPosition(position);
            } catch (DeviceException) {
                if (!suppressException) {
                    throw;
                }
            }
            return result;
        }

        /// <summary>Checks current ticket position (e.g. at external or internal opening) and suppress exceptions (result will be <c>false</c>).</summary>
        /// <param name="positionList">Collection of the requested position of a ticket.</param>
        /// <param name="suppressException">Indicates to suppress exceptions like <see cref="DeviceException"/>.</param>
        /// <returns>
        /// <c>true</c> if ticket is present in of the list of opening, otherwise <c>false</c>.
        /// In case of an exception and <paramref name="suppressException"/> equals <c>true</c>, then the returned value is <c>false</c>.
        /// </returns>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException) {
            bool result = false;
            // The first position reporting a card ends the loop. With suppression, an error at one
            // position only makes that position false. An empty list gives false.
            foreach(TicketPosition position in positionList) {
                result = this.IsTicketInPosition(position, suppressException);
                if (result) {
                    break;
                }
            }
            return result;
        }

        /// <summary>Checks, if a ticket is in print position.</summary>
        /// <returns>True if there is a ticket in print/selway; False - otherwise (no ticket or wrong position).</returns>
        private bool IsTicketInPrintPosition() {
            return this._theEvolisDevice.IsTicketInPrintPosition();
        }

        /// <summary>Transports ticket from source to destination in a specific way.</summary>
        /// <param name="source">Ticket source like hopper or feeder position.</param>
        /// <param name="destination">Ticket destination where it should eject too. E.g. hopper or retract box.</param>
        public void Transport(TicketPosition source, TicketPosition destination) {
            this.Transport(source, destination, TransportOptions.None);
        }

        /// <summary>Transports ticket from source to destination in a specific way.</summary>
        /// <param name="source">Ticket source like hopper or feeder position.</param>
        /// <param name="destination">Ticket destination where it should eject too. E.g. hopper or retract box.</param>
        /// <param name="options">Specifies the options to use for transportation.</param>
        public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options) {
            Trace.Write("EvolisPrinterDeviceSO.Transport() entered", TraceLevel.Debug, "Evolis", "CDL");

            // Sources are limited to the trays and Internal, and the only destination is Internal.
            // Transport from Internal to Internal returns without doing anything.
            switch (source) {
                case TicketPosition.Tray1:
                case TicketPosition.Tray2:
                case TicketPosition.Internal:
                    // valid
                    break;
                default:
                    throw new DeviceException(DeviceErrorCode.MessageInvalidParameter, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid source {0} ", source));	// DECIDED against Trc-Msg-Id= TraceMessages.Device.DeviceXInvalidParameterY
            }

            switch (destination) {
                case TicketPosition.Internal:
                    if (source == TicketPosition.Internal) {
                        return;
                    }

                    Feed(source);
                    break;

                default:
                    throw new DeviceException(DeviceErrorCode.DeviceError, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid destination {0} ", destination));   // DECIDED against Trc-Msg-Id= TraceMessages.Device.DeviceXInvalidParameterY
            }

            Trace.Write("EvolisPrinterDeviceSO.Transport() entered", TraceLevel.Debug, "Evolis", "CDL");
        }
        #endregion

        #region Incidents - Member

        /// <summary>Gets all faults, current present.</summary>
        public ICollection<Fault> Faults {
            get {
                ICollection<Fault> result;

                lock (_incidentsSynchronizer) {
                    result = (ICollection<Fault>)_faults;
                }
                return result;
            }
        }

        /// <summary>Gets all warnings, current present.</summary>
        public ICollection<Warning> Warnings {
            get {
                ICollection<Warning> result;

                lock (_incidentsSynchronizer) {
                    result = (ICollection<Warning>)_warnings;
                }
                return result;
            }
        }
        #endregion

        #region Faults and Warnings - Members

        /// <summary>Occurs when a new fault comes up.</summary>
        public event EventHandler<IncidentEventArgs<Fault>> FaultAppeared;

        /// <summary>Occurs when a fault gone.</summary>
        public event EventHandler<IncidentEventArgs<Fault>> FaultDisappeared;

        /// <summary>Occurs when a new warning comes up.</summary>
        public event EventHandler<IncidentEventArgs<Warning>> WarningAppeared;

        /// <summary>Occurs when a warning gone.</summary>
        public event EventHandler<IncidentEventArgs<Warning>> WarningDisappeared;

        /// <summary>Raises the <see cref="FaultAppeared"/> event.</summary>
        /// <param name="args">An <see cref="IncidentEventArgs"/> that contains the event data.</param>
        protected void OnFaultAppeared(IncidentEventArgs<Fault> args) {
            this.FaultAppeared.FireAsync(this, args);
        }

        /// <summary>Raises the <see cref="FaultDisappeared"/> event.</summary>
        /// <param name="args">An <see cref="IncidentEventArgs"/> that contains the event data.</param>
        protected void OnFaultDisappeared(IncidentEventArgs<Fault> args) {
            this.FaultDisappeared.FireAsync(this, args);
        }

        /// <summary>Raises the <see cref="WarningAppeared"/> event.</summary>
        /// <param name="args">An <see cref="IncidentEventArgs"/> that contains the event data.</param>
        protected void OnWarningAppeared(IncidentEventArgs<Warning> args) {
            this.WarningAppeared.FireAsync(this, args);
        }

        /// <summary>Raises the <see cref="WarningDisappeared"/> event.</summary>
        /// <param name="args">An <see cref="IncidentEventArgs"/> that contains the event data.</param>
        protected void OnWarningDisappeared(IncidentEventArgs<Warning> args) {
            this.WarningDisappeared.FireAsync(this, args);
        }

        /// <summary>Clears all faults and warnings collection.</summary>
        private void ClearAllIncidents() {
            lock (_incidentsSynchronizer) {
                _faults.Clear();
                _warnings.Clear();
            }
        }

        // Synchronize the access to the incidents list and events.
        Synchronizer _incidentsSynchronizer = new Synchronizer();
        /// <summary>
        /// Both lists are guarded by _incidentsSynchronizer. In the handlers, every add or remove
        /// also raises the matching appeared or disappeared event.
        /// </summary>
        List<Fault> _faults = new List<Fault>();
        List<Warning> _warnings = new List<Warning>();

        #endregion

        #region ITicketPrinter2-Member

        /// <summary>Gets the printing capabilities of the device.</summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities {
            get {return this.Capabilities.PrintingCaps;}
        }

        /// <summary>Prints the specified imprint.</summary>
        /// <param name="imprint">Bitmap to print.</param>
        /// <param name="printParams">Specifies the printing parameters.</param>
        /// <summary>
        /// The Evolis printer has no built-in test card; a test print is a PrintTicket with a test image
        /// of the printable area (a grid unless the parameters name another pattern).
        /// </summary>
        public void PrintTestCard(TicketTestCardParams printParams) {
            if (InProductionMode()) {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }
            using (Bitmap testCard = new Bitmap(_theEvolisDevice.Width, _theEvolisDevice.Height)) {
                using (Graphics g = Graphics.FromImage(testCard)) {
                    g.Clear(Color.White);
                    TestCardPattern pattern = printParams.TestPattern ?? TestCardPattern.Grid;
                    int step = pattern == TestCardPattern.NarrowGrid || pattern == TestCardPattern.VerticalLines ? 10 : 50;
                    if (pattern == TestCardPattern.Black) {
                        g.FillRectangle(Brushes.Black, 0, 0, testCard.Width, testCard.Height);
                    } else if (pattern == TestCardPattern.Text) {
                        using (Font font = new Font(FontFamily.GenericSansSerif, 24f)) {
                            g.DrawString("Test " + _theEvolisDevice.Width + " x " + _theEvolisDevice.Height, font, Brushes.Black, 20f, 20f);
                        }
                    } else {
                        for (int x = 0; x < testCard.Width; x += step) {
                            g.DrawLine(Pens.Black, x, 0, x, testCard.Height - 1);
                        }
                        for (int y = 0; pattern != TestCardPattern.VerticalLines && y < testCard.Height; y += step) {
                            g.DrawLine(Pens.Black, 0, y, testCard.Width - 1, y);
                        }
                    }
                }
                PrintTicket(testCard, printParams);
            }
        }

        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams) {
            DeviceHelper.DitherBitmap(imprint);
            DeviceHelper.RotateImage(imprint);

            // Unlike PrintTicket(TicketPrintParams), the contrast set here stays active after
            // printing.
            float printIntensity = MyActiveConfig.PrintIntensityPercent;
            if (printParams.PrintIntensity != null) {
                printIntensity = printParams.PrintIntensity.Value;
            }
            int printContrastBlackValue = GetEvolisPrintContrast(printIntensity);
            _theEvolisDevice.SetPrintContrast(EvolisPrinter.PrintColor.Black, printContrastBlackValue);

            // Clearing happens before the new buffer is set, so it removes only older content.
            if ((printParams.PrintAction & TicketPrintAction.ClearPrintBuffer) != 0 ) {
                _theEvolisDevice.ClearBitmap(EvolisPrinter.PrintColor.Black);
            }

            // With Eject, the buffer is sent inside a printer sequence closed by SequenceEnd.
            // Without it, PrintLayer prints and the card is not ejected, as in SendSequenceEnd.
            if (printParams.Eject) {
                _theEvolisDevice.SequenceStart();
                _theEvolisDevice.SetPrintBuffer(EvolisPrinter.PrintColor.Black, imprint);
                _theEvolisDevice.SequenceEnd();
            } else {
                _theEvolisDevice.SetPrintBuffer(EvolisPrinter.PrintColor.Black, imprint);
                _theEvolisDevice.PrintLayer(EvolisPrinter.PrintColor.Black);
            }
        }
        #endregion

        #region Machine-Api

        /// <summary>Gets the smart card reader offset.</summary>
        /// <returns>The smart card reader offset.</returns>
        public int GetSmartCardReaderOffset() {
            return _theEvolisDevice.GetSmartCardOffsetPosition();
        }

        /// <summary>Sets the smart card reader offset.</summary>
        /// <param name="offset">Position of smart card reader in steps from ticket head.</param>
        public void SetSmartCardReaderOffset(int offset) {
            // On Quantum printers, ApplyConfig sets this back to 1500.
            _theEvolisDevice.SetSmartCardOffsetPosition(offset);
        }

        /// <summary>Gets the status of the feeder.</summary>
        /// <param name="sensor">Sensor to query.</param>
        /// <returns>Sensor result.</returns>
        public EvolisPrinter.FeederSensorResult GetFeederStatus(EvolisPrinter.FeederSensor sensor) {
            return _theEvolisDevice.GetFeederStatus(sensor);
        }

        /// <summary>Discards ticket from gate station to retract drum.</summary>
        public void DiscardTicket() {
            this.Eject(TicketPosition.Retract);
        }

        /// <summary>Discards ticket from gate station to retract drum.</summary>
        /// <param name="suppressExc">Indicates to suppress exceptions like <see cref="DeviceException"/>.</param>
        public void DiscardTicket(bool suppressExc) {
            // Only DeviceExceptions are suppressed. Eject wraps printer errors into
            // DeviceException, so those are suppressed too.
            try {
                this.Eject(TicketPosition.Retract);
            } catch (DeviceException) {
                if (!suppressExc) throw;
            }
        }

        /// <summary>Discards ticket to specific eject position.</summary>
        /// <param name="destination">Ticket destination where it should discard too.</param>
        public void DiscardTicket(TicketPosition destination) {
            this.Eject(destination);
        }

        /// <summary>Discards ticket to specific eject position.</summary>
        /// <param name="destination">Ticket destination where it should discard too.</param>
        /// <param name="suppressExc">Indicates to suppress exceptions like <see cref="DeviceException"/>.</param>
        public void DiscardTicket(TicketPosition destination, bool suppressExc) {
            try {
                this.Eject(destination);
            } catch (DeviceException) {
                if (!suppressExc) throw;
            }
        }

        #endregion

    } // class

} // namesapce
