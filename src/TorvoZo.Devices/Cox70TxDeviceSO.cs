using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices {
    /// <summary>
    /// an easy-to-use implementation of Cox70Tx device operation
    /// </summary>
    [SuppressMessage("Microsoft.Naming", "CA1706:ShortAcronymsShouldBeUppercase")]
    public class Cox70TxDeviceSO : DeviceSO, ITicketProducer, ITicketPrinter2, IThermoPrinter, ITicketPrinter, ITicketPrinterDevice, IThermoEraser, ITicketEraser, IThermoHead, ITicketPositioner, ITicketTransporter, IDataCarrierReader, IDataCarrierWriter, ITrayUnit, ICleanable, IUpdatable, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator {

        /// <summary>
        /// Used as position and height for every barcode read, and stored unchanged in the
        /// resulting read layer.
        /// </summary>
        private static class Constants {
            public const int BarcodeReadPosition = 100;
            public const int BarcodeReadHeight = 300;
        }

        private static Bll4.ReadFlags GetBll4ReadFlags(DataCarrierReadParams readParams) {
            return Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
        }

        private static Bll4.Technology GetBll4Technology(DataCarrierTechnology technology) {
            return Bll4DataCarrierAccess.CreateBll4TechnologyFlags(technology);
        }

        /// <summary>
        /// External and every position not listed here (Internal, FrontTray, Unknown) map to
        /// Manual.
        /// </summary>
        private static Cox70Tx.FeedPosition GetCox70TxFeedPosition(TicketPosition feedPosition) {
            var deviceFeedPos = Cox70Tx.FeedPosition.Manual;

            switch (feedPosition) {
            case TicketPosition.Manual:
                deviceFeedPos = Cox70Tx.FeedPosition.Manual;
                break;
            case TicketPosition.External:
                deviceFeedPos = Cox70Tx.FeedPosition.Manual;
                break;
            case TicketPosition.Tray1:
                deviceFeedPos = Cox70Tx.FeedPosition.Tray1;
                break;
            case TicketPosition.Tray2:
                deviceFeedPos = Cox70Tx.FeedPosition.Tray2;
                break;
            case TicketPosition.Tray3:
                deviceFeedPos = Cox70Tx.FeedPosition.Tray3;
                break;
            }
            return deviceFeedPos;
        }

        /// <summary>
        /// All positions are ORed together, so duplicates are harmless. A position with none of the
        /// three flags adds nothing, and the result can be None. AutoScan3 never matches None, so
        /// it waits the full timeout, and the read ends with NoTicket.
        /// </summary>
        private static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions) {
            if (positions == null) {
                throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
            }
            if (positions.Length == 0) {
                throw new ArgumentException("list of read/write positions must not be an empty list!", "positions");
            }

            var readUnit = Bll4.ReadUnit.None;

            foreach (var pos in positions) {
                if ((pos & DataCarrierReadWritePosition.BarcodeScanner) != 0) {
                    readUnit |= Bll4.ReadUnit.Barcode;
                }
                if ((pos & DataCarrierReadWritePosition.InternalAntenna) != 0) {
                    readUnit |= Bll4.ReadUnit.InternalAntenna;
                }
                if ((pos & DataCarrierReadWritePosition.ExternalAntenna) != 0) {
                    readUnit |= Bll4.ReadUnit.ExternalAntenna;
                }
            }
            return readUnit;
        }

        /// <summary>
        /// A pattern takes precedence over a pattern number. Black and Triangles both map to 1.
        /// When neither is set, or the pattern is not listed, 0 is sent to the device unchanged.
        /// </summary>
        private static int GetCox70TxTestCardNumber(TicketTestCardParams printParams) {
            var tcNr = 0;

            if (printParams.TestPattern != null) {
                switch (printParams.TestPattern.Value) {
                case TestCardPattern.Black:
                    tcNr = 1;
                    break;
                case TestCardPattern.Eye:
                    tcNr = 2;
                    break;
                case TestCardPattern.Grid:
                    tcNr = 5;
                    break;
                case TestCardPattern.NarrowGrid:
                    tcNr = 3;
                    break;
                case TestCardPattern.Text:
                    tcNr = 9;
                    break;
                case TestCardPattern.Triangles:
                    tcNr = 1;
                    break;
                case TestCardPattern.VerticalLines:
                    tcNr = 7;
                    break;
                }
            } else if (printParams.TestPatternNumber != null) {
                tcNr = printParams.TestPatternNumber.Value;
            }
            return tcNr;
        }

        /// <summary>
        /// Turns a barcode layer position in mm into a device barcode block in dots. Null or empty
        /// data and null caps are rejected before any calculation.
        /// </summary>
        private static Cox70TxBarcodeBlock GetCox70TxBarcodeBlock(byte[] barcodeData, BarcodePosition barcodePos, TicketPrinterCapabilities caps) {
            if (barcodeData == null) {
                throw new ArgumentNullException("barcodeData");
            }
            if (barcodeData.Length == 0) {
                throw new ArgumentException("barcodeData");
            }
            if (caps == null) {
                throw new ArgumentNullException("caps");
            }

            Cox70TxBarcodeBlock block = null;

            // The barcode width depends only on the number of data bytes. The two constants are
            // passed to CalculateI2Of5BarcodeWidth unchanged for every barcode.
            var barcodeWidthDots = DataCarrierHelper.CalculateI2Of5BarcodeWidth(barcodeData.Length, 0.254f, 2.3333333f);

            // A null position selects a fixed layout: left 110, direction TopToBottom, height 120,
            // and Y taken from 320 minus half the converted width. A converted width of 472 gives
            // Y = 320 - 236 = 84.
            if (barcodePos == null) {
                // legacy code
                const float barcodeLeft = 110f;
                const float barcodeRight = 320f;

                // calc variables
                var printInc = barcodeWidthDots * caps.VerticalResolution / 25.4f;
                var barcodeDirection = Cox70Tx.BarcodeDirection.TopToBottom;
                var xPos = barcodeRight - (printInc / 2f);
                var barcodeDecHeightMu = 120.000475f;

                block = new Cox70TxBarcodeBlock {
                    BlockData = barcodeData,
                    PositionX = (int)Math.Round(barcodeLeft, 0),
                    PositionY = (int)Math.Round(xPos, 0),
                    Direction = barcodeDirection,
                    Height = (int)Math.Round(barcodeDecHeightMu, 0)
                };
                
            } else {
                // A None direction yields no block at all. SendBarcodeLayer then draws nothing and
                // leaves the production barcode data untouched.
                if (barcodePos.PrintDirection == BarcodeDirection.Unknown) {
                    return null;
                }

                var width = barcodePos.X;
                var height = barcodePos.Y;

                // Near keeps the given X/Y. Center moves the start by half the slack between the
                // configured Width and the computed barcode width, and Far moves it by the whole
                // slack. With Width 40 and a barcode width of 30, Center shifts by 5 and Far by
                // 10. BottomToTop and LeftToRight subtract because they run the other way. Note
                // that the local named width holds the X coordinate and height holds the Y
                // coordinate.
                if (barcodePos.Alignment != StringAlignment.Near) {
                    if (barcodePos.Alignment == StringAlignment.Center) {
                        if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                            width += (barcodePos.Width - barcodeWidthDots) / 2;
                        } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                            width -= (barcodePos.Width - barcodeWidthDots) / 2;
                        } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                            height += (barcodePos.Width - barcodeWidthDots) / 2;
                        } else if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                            height -= (barcodePos.Width - barcodeWidthDots) / 2;
                        }
                    } else if (barcodePos.Alignment == StringAlignment.Far) {
                        if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                            width += (barcodePos.Width - barcodeWidthDots);
                        } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                            width -= (barcodePos.Width - barcodeWidthDots);
                        } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                            height += (barcodePos.Width - barcodeWidthDots);
                        } else if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                            height -= (barcodePos.Width - barcodeWidthDots);
                        }
                    }
                }

                var barcodeHeightMm = barcodePos.Height;
                // The barcode height is converted from mm to dots with the vertical resolution, so
                // 10 mm at 300 dpi is about 118.1 dots.
                var barcodeHeightDots = barcodeHeightMm * caps.VerticalResolution / 25.4f;
                // Y positions are mirrored against 85.725 mm and converted with the horizontal
                // resolution. For example, Y = 10 mm at 300 dpi gives 75.725 * 300 / 25.4 ≈ 894.4
                // dots.
                var posYInMm = (85.725f - height);
                var posYInDot = posYInMm * caps.HorizontalResolution / 25.4f;
                var posXInDots = width * caps.VerticalResolution / 25.4f;

                var dir = Cox70Tx.BarcodeDirection.TopToBottom;

                if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom) {
                    dir = Cox70Tx.BarcodeDirection.TopToBottom;
                    posYInDot = (85.725f - height) * caps.HorizontalResolution / 25.4f;
                    // TopToBottom moves the mirrored start back by the barcode height (894.4 -
                    // 118.1 = 776.3 in the example above). BottomToTop moves it forward by the
                    // same amount. The two sideways directions keep the mirrored Y unchanged.
                    posYInDot = posYInDot - barcodeHeightDots;
                    posXInDots = width * caps.VerticalResolution / 25.4f;
                } else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop) {
                    dir = Cox70Tx.BarcodeDirection.BottomToTop;
                    posYInDot = (85.725f - height) * caps.HorizontalResolution / 25.4f;
                    posYInDot = posYInDot + barcodeHeightDots;
                    posXInDots = width * caps.VerticalResolution / 25.4f; 
                } else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft) {
                    dir = Cox70Tx.BarcodeDirection.RightToLeft;
                    posYInDot = (85.725f - height) * caps.HorizontalResolution / 25.4f;
                    posXInDots = width * caps.VerticalResolution / 25.4f; 
                } else if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight) {
                    dir = Cox70Tx.BarcodeDirection.LeftToRight;
                    posYInDot = (85.725f - height) * caps.HorizontalResolution / 25.4f;
                    posXInDots = width * caps.VerticalResolution / 25.4f; 
                }
                // Both physical offsets are truncated to whole dots before being applied. The
                // vertical offset is subtracted from the mirrored Y and the horizontal offset is
                // added to X. At 300 dpi, an offset of 1.5 mm moves by 17 dots, not 17.7.
                posYInDot = posYInDot - (int)(caps.VerticalOffset * caps.VerticalResolution / 25.4f);
                posXInDots = posXInDots + (int)(caps.HorizontalOffset * caps.HorizontalResolution / 25.4f);

                // Dividing by 0.083333 is almost the same as multiplying by 12, so 10 mm gives
                // 120. That is the same height the null-position layout uses at 144.
                var blockHeight = barcodeHeightMm / 0.083333f;

                // The axes swap here: the mirrored Y in dots goes into PositionX, and the X in
                // dots goes into PositionY.
                block = new Cox70TxBarcodeBlock {
                    BlockData = barcodeData,
                    PositionX = (int)Math.Round(posYInDot, 0),
                    PositionY = (int)Math.Round(posXInDots, 0),
                    Height = (int)Math.Round(blockHeight, 0),
                    Direction = dir
                };
            }
            return block;
        }

        /// <summary>
        /// Maps a print intensity percent to device units as 50 + (p - 50) * 2, truncated and
        /// clamped to 50..250. Examples: 100 gives 150, 150 gives 250, 75.3 gives 100 (100.6
        /// truncated), 30 gives 50, and 175 gives 250. The range 50..150 advertised in
        /// CreateTicketPrinterCapabilities covers exactly the unclamped span.
        /// </summary>
        private static int GetCox70TxPrintIntensity(float printIntensity) {
            var actValue = 100;

            // Korrektur: Auf das hier berechnete Druckintensitaetsniveau muessen im Ticket-Drucker 50 Einheiten
            // hinzuaddiert werden! Es wird niemals ein Wert zwischen 0 und 49 persistiert!
            actValue = (int)((float)50 + ((float)printIntensity - (float)50) * 2.0f);
            if (actValue < 50) {
                actValue = 50;
            }
            if (actValue > 250) {
                actValue = 250;
            }
            return actValue;
        }

        /// <summary>
        /// Erase intensity is not scaled, unlike print intensity. It is only truncated to whole
        /// units and clamped to 50..150, so 149.9 gives 149, 200 gives 150, and 10 gives 50.
        /// </summary>
        private static int GetCox70TxEraseIntensity(float eraseIntensity) {
            var actValue = 100;

            actValue = (int)eraseIntensity;
            if (actValue < 50) {
                actValue = 50;
            }
            if (actValue > 150) {
                actValue = 150;
            }
            return actValue;
        }

        /// <summary>
        /// determines whether this device instance talks to a cox70tx device connected indirectly or directly (wireless/network)
        /// </summary>
        /// <returns>true - yes, false - no</returns>
        public bool IsWirelessConnection() {
            // Always false for this device class.
            return false;
        }

        /// <summary>
        /// device serial number
        /// </summary>
        public string DeviceSerialNumber {
            get {
                return this.SerialNumber;
            }
        }

        /// <summary>
        /// device identification
        /// </summary>
        public string DeviceId {
            get {
                // Same value as CompleteDeviceSerialNumber.
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        /// <summary>
        /// complete device serial number
        /// </summary>
        public string CompleteDeviceSerialNumber {
            get {
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        /// <summary>
        /// constructs file name filters customized for a dialog
        /// </summary>
        /// <returns>a new file name filter instance or null if no filters required</returns>
        public FileFilterCollection CreateFirmwareFileNameFilter() {
            var list = new FileFilterCollection {
                new FileFilter("Cox70TX firmware (TX*.x70)", "TX??????.x70")
            };
            return list;
        }

        /// <summary>
        /// decision if the given resource file (file name) could be handled by this firmware
        /// </summary>
        /// <param name="fileName">resource file name</param>
        /// <returns>true - file name can de handled, false - file name can not be handled</returns>
        public bool IsFirmwareFileNameCorrect(string fileName) {
            var isCorrect = false;
            var name = Path.GetFileName(fileName);

            // Only the "TX" prefix and the last three characters are compared, case-insensitively.
            // "tx1.X70" and "TXabcx70" both pass, although the dialog filter asks for six
            // characters and a ".x70" extension.
            if (name.StartsWith("TX", StringComparison.OrdinalIgnoreCase) && name.EndsWith("x70", StringComparison.OrdinalIgnoreCase)) {
                isCorrect = true;
            }
            return isCorrect;
        }

        public bool CanHandleFirmwareFile(string fileName) {
            return true;
        }

        /// <summary>
        /// collects firmware update objects describing software updates for the device
        /// 
        /// recommended file naming convention: see base method specification
        /// </summary>
        /// <param name="directoryName">a directory from which updates are collected</param>
        /// <param name="searchOption">specify if currend or subdirs should be included in search</param>
        /// <returns>a collection of firmware updates (each list item describes a distict firmware</returns>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption) {
            // An empty name raises ArgumentNullException, and a missing directory raises
            // ArgumentException. Files are matched as "TX" plus six characters plus ".x70", and
            // the current device Version is passed along.
            if (string.IsNullOrEmpty(directoryName)) {
                throw new ArgumentNullException("directoryName");
            }
            if (!Directory.Exists(directoryName)) {
                throw new ArgumentException("directoryName");
            }

            var collection = DeviceHelper.CollectFirmwareUpdate(
                "Cox70TX",
                "TX", "??????",
                ".x70", directoryName, searchOption,
                this.Version
            );
            return collection;
        }

        /// <summary>
        /// checks if a firmware update can be carried out or not
        /// INTERNAL USE ONLY!
        /// </summary>
        /// <param name="directory">directory holding firmware update</param>
        /// <returns>a collection of suitable firmware updates</returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory) {
            // Defaults to searching all subdirectories, without the directory version.
            return this.CheckFirmwareUpdate(directory, SearchOption.AllDirectories, false);
        }

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption) {
            return this.CheckFirmwareUpdate(directory, searchOption, false);
        }

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion) {
            var suitableFwu = new Collection<FirmwareUpdate>();
            var fwuList = this.CollectFirmwareUpdate(directory, searchOption);
            suitableFwu = DeviceHelper.FilterFirmwareUpdates(fwuList, useDirectoryVersion);
            return suitableFwu;
        }

        /// <summary>
        /// performs a firmware update
        /// </summary>
        /// <param name="firmwareUpdate">firmware update object</param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate) {
            if (firmwareUpdate == null) {
                throw new ArgumentNullException("firmwareUpdate");
            }

            this.UpdateFirmware(firmwareUpdate.FullFileName);
        }

        /// <summary>
        /// [obsolete] performs a firmware update
        /// </summary>
        /// <param name="fileName">file name of resource file</param>
        /// <param name="subDeviceId">sub device id</param>
        public void UpdateFirmware(string fileName, int subDeviceId) {
            // The sub device id is ignored.
            this.UpdateFirmware(fileName);
        }

        /// <summary>
        /// performs a firmware update
        /// </summary>
        /// <param name="fileName">file name of resource file</param>
        public void UpdateFirmware(string fileName) {
            // Every check runs before the lock and before EnterBoot, so a rejected file never puts
            // the device into the boot kernel. CanHandleFirmwareFile always returns true, so only
            // the name check below can reject a file that exists.
            if (string.IsNullOrEmpty(fileName)) {
                throw new ArgumentNullException("fileName");
            }
            if (!File.Exists(fileName)) {
                throw new FileNotFoundException("firmware file not found", fileName);
            }
            if (!this.IsFirmwareFileNameCorrect(fileName)) {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }
            if (!this.CanHandleFirmwareFile(fileName)) {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }

            // The file is read as text in chunks of 4096 characters and re-encoded as ASCII. Any
            // non-ASCII character is sent as '?', which keeps the byte count equal to the
            // character count passed as the length.
            var txtLen = 4096;

            var txtBuf = new char[txtLen];

            Diagnostics.Trace.Write("Cox70TxDeviceSO.UpdateFirmware() entered", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");
            DeviceHelper.TraceDeviceVersionInfo(_theDevice, Diagnostics.TraceLevel.Info, "Cox70Tx", "CDL");

            Diagnostics.Trace.Write("Applying firmware file " + Path.GetFileName(fileName), Diagnostics.TraceLevel.Info, "Cox70Tx", "CDL");

            // The device synchronizer is held for the whole update, including the reconnect, the
            // reapplied configuration and the final state events.
            lock (_theDevice.Synchronizer) {
                // The outer finally raises Exit 0 and Exit 100 on every path, so listeners receive
                // both even after a failure.
                try {
                    // Fire "Entering" notification event
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));

                    Thread.Sleep(100);

                    // Fire ready for data notification event
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

                    // make sure we are in boot kernel mode - if already in boot mode "EnterBoot" directly exits
                    try {
                        // A failed EnterBoot aborts before any firmware data is sent.
                        _theDevice.EnterBoot();
                    } catch (Exception ex) {
                        Diagnostics.Trace.WriteException("Error during 'EnterBoot' of firmware update!", ex, "Cox70Tx", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    var lastPercent = -1;

                    try {
                        using (var reader = new StreamReader(fileName)) {
                            var readBytes = 0;

                            while ((readBytes = reader.Read(txtBuf, 0, txtLen)) > 0) { // wird die Anzahl (auch: 0) der tatsaechlich eingelesenen Zeichen zurueckgegeben
                                _theDevice.LoadBootData(Encoding.ASCII.GetBytes(txtBuf, 0, readBytes), readBytes);

                                // because download operation is near the end, lets fire a notification event
                                var percent = Convert.ToInt32(Math.Round(Convert.ToDecimal(reader.BaseStream.Position) / Convert.ToDecimal(reader.BaseStream.Length) * 100, 0));

                                if (percent != lastPercent) {
                                    lastPercent = percent;
                                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, lastPercent));
                                }
                            }
                        }
                    } catch (Exception ex) {
                        Diagnostics.Trace.WriteException("Error during firmware update!", ex, "Cox70Tx", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    } finally {
                        // Download 100 is raised even when the transfer fails, before the wrapped
                        // exception leaves.
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
                    }

                    // now send exit command, reboot device
                    // this triggers/grants that we get a new get device info response from the boot kernel
                    try {
                        // If DownloadEnd fails, the reconnect is skipped and the failure is
                        // reported as FirmwareDownloadFailed.
                        _theDevice.DownloadEnd();
                    } catch (Exception ex) {
                        Diagnostics.Trace.WriteException("Error during 'ExitBoot' of firmware update!", ex, "Cox70Tx", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    try {
                        // Fire reconnect notification event
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

                        Thread.Sleep(1000);

                        // now recpnnect devcie to get a new device info response from the boot kernel
                        for (var i = 20; i > 0; i--) {
                            try {
                                this.BaseDevice.Disconnect();
                                Thread.Sleep(1000);

                                this.BaseDevice.Connect();
                                Thread.Sleep(1000);
                                break;
                            } catch (Exception) {
                                if (i <= 1) {
                                    throw;
                                }
                            }
                        }

                        // OnDeviceConnected initializes the printer and chip modules only if the
                        // device has left Download state.
                        this.OnDeviceConnected();

                        // wiederholt die Konfiguration
                        var oldConfig = this.ActiveConfig;

                        // ApplyConfig returns without applying anything while the device is still
                        // in Download state.
                        if (oldConfig != null) {
                            this.ApplyConfig(oldConfig);
                        }
                    } catch (Exception ex) {
                        Diagnostics.Trace.WriteException("Error during reconnect after firmware update!", ex, "Cox70Tx", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    } finally {
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
                    }
                } finally {
                    // Fire "Exit" notification event
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));

                    Thread.Sleep(100);

                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
                }

                // zusaetzlich wird der Status zurueckgesetzt, da wir im Boot-Kernel Status OK mit Ready-Flag liefern

                // [Statusevents]

                this.SetDeviceState(_theDevice.DeviceState);
                // This is reached only on success, because every failure above leaves the lock by
                // exception.
                this.SetDeviceBusyState(DeviceBusyState.Idle);

                // [die folgenden Events sorgen dafuer, dass die Behandlung Online beim naechsten Mal funktioniert]

                this.SetPowerState(PowerState.Online);
                // With this flag set, listeners see an extra Offline then Online change, 100 ms
                // apart, after the Online just above.
                if (this.ActiveConfig != null && this.ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate) {
                    this.SetPowerState(PowerState.Offline);
                    Thread.Sleep(100);
                    this.SetPowerState(PowerState.Online);
                }
            } // END OF LOCK

            Diagnostics.Trace.Write("Firmware update OK!", Diagnostics.TraceLevel.Info, "Cox70Tx", "CDL");
            DeviceHelper.TraceDeviceVersionInfo(_theDevice, Diagnostics.TraceLevel.Info, "Cox70Tx", "CDL");

            Diagnostics.Trace.Write("Cox70TxDeviceSO.UpdateFirmware() finished", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// notification event handler invoked whenever firmware download progress changes
        /// </summary>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;


        protected override BaseDevice BaseDevice {
            get {
                return _theDevice;
            }
        }

        private Cox70TxConfig MyActiveConfig {
            get {
                return (Cox70TxConfig)this.ActiveConfig;
            }
        }

        private readonly TicketPosition[] _supportedTicketPositions = new[] {
            TicketPosition.Internal
        };

        private Cox70Tx _theDevice;
        private Bll4DataCarrierAccess _bll4DataCarrierAccess;

        private Cox70TxDeviceSO() {

        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Cox70TxDeviceSO"/> class.
        /// </summary>
        /// <param name="comm">
        /// The comm.
        /// </param>
        public Cox70TxDeviceSO(Communication comm) {
            _theDevice = new Cox70Tx(comm);
            // Chip access works on the Bll4Device owned by the device object created just above.
            _bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
        }

        /// <summary>
        /// Check if the given communication object could be handled by this device object
        /// </summary>
        /// <param name="comm">
        /// communication object
        /// </param>
        /// <returns>
        /// true - communication is valid for this device, false - communication is NOT valid for this device
        /// </returns>
        public override bool IsValidDeviceComm(Communication comm) {
            // Only parallel communication is accepted.
            return comm is ParallelCommunication;
        }

        /// <summary>
        /// applies the given config template
        /// </summary>
        /// <param name="config">a DeviceConfig-derived object</param>
        protected override void ApplyConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }

            var deviceConfig = config as Cox70TxConfig;

            if (deviceConfig == null) {
                throw new ArgumentException("Specified configuration must be of type Cox70TxConfig", "config");
            }

            Diagnostics.Trace.Write("Cox70TxDeviceSO.ApplyConfig() entered", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");

            // In boot kernel mode this returns before base.ApplyConfig, so no setting at all is
            // applied. UpdateFirmware calls ApplyConfig again once the device is reconnected.
            if (_theDevice.DeviceState == Devices.DeviceState.Download) {
                Diagnostics.Trace.Write("Cox70TxDeviceSO.ApplyConfig() is in boot kernel mode!", Diagnostics.TraceLevel.Warning, "Cox70Tx", "CDL");
                return;
            }

            try {
                base.ApplyConfig(config);

                DeviceHelper.CheckAndUpdatePermissionTable(deviceConfig, _theDevice.Bll4Device, _theDevice.SerialNumber);
                DeviceHelper.CheckAndUpdateChipIdCollection(deviceConfig, _theDevice.Bll4Device);

                // setup device timeouts
                _theDevice.SetFeedTimeout(deviceConfig.ManualFeedTimeout);

                // PrintIntensity will fire immediately (not at the end of this method!)
                var printIntensityPercent = deviceConfig.PrintIntensityPercent;
                var printIntensity = GetCox70TxPrintIntensity(printIntensityPercent);
                // The normal and metamorphosis print strobe times always receive the same
                // converted value. The same holds for the erase strobe times below.
                _theDevice.SetPrintStrobeTime(printIntensity);
                _theDevice.SetMetamorphosisPrintStrobeTime(printIntensity);

                // EraseIntensity will fire immediately (not at the end of this method!)
                var eraseIntensityPercent = deviceConfig.EraseIntensityPercent;
                var eraseIntensity = GetCox70TxEraseIntensity(eraseIntensityPercent);
                _theDevice.SetEraseStrobeTime(eraseIntensity);
                _theDevice.SetMetamorphosisEraseStrobeTime(eraseIntensity);

                // The preheat timeout is sent only when it differs from the value the device
                // reports.
                if (deviceConfig.PreheatTimeout != _theDevice.PreheatTimeout) {
                    _theDevice.SetPreheatTimeout(deviceConfig.PreheatTimeout);
                }
            } catch (Exception ex) {
                // Every failure is traced and rethrown unchanged, so settings applied before the
                // failing step stay in effect.
                Diagnostics.Trace.WriteException("Cox70TxDeviceSO.ApplyConfig()", ex, "Cox70Tx", "CDL");
                throw;
            }

            Diagnostics.Trace.Write("Cox70TxDeviceSO.ApplyConfig() finished", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="Cox70TxDeviceSO"/> and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing) {
            // Shutdown runs before the device object is disposed, and base.Dispose runs in every
            // case.
            try {
                if (!Disposed) {
                    if (disposing) {
                        // finish any pending operation
                        // shuts down the device connection
                        this.Shutdown();

                        if (lastBitmap != null) {
                            lastBitmap.Dispose();
                            lastBitmap = null;
                        }

                        // free managed resources
                        if (_theDevice != null) {
                            _theDevice.Dispose();
                            _theDevice = null;
                        }
                    }
                }
            } finally {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Creates the device capabilities.
        /// </summary>
        /// <returns>
        /// The <see cref="DeviceCapabilities"/>.
        /// </returns>
        protected override DeviceCapabilities CreateDeviceCapabilities() {
            var caps = new DeviceCapabilities ();

            // When the device is not alive or is in Download state, an empty capabilities object
            // with no printing caps is returned.
            if (_theDevice.IsAlive()) {
                if (_theDevice.DeviceState != Devices.DeviceState.Download) {
                    const TicketMediaType TICKET_CARD = TicketMediaType.KeyCard;
                    const TicketMediaType TICKET_PAPER = TicketMediaType.KeyTicket;
                    const TicketMediaType TICKET_SWATCH = TicketMediaType.Swatch;

                    // All chip media functions and the keycard/swatch equipment depend only on the
                    // version string containing "BLL:".
                    var bll = _theDevice.VersionString.Contains("BLL:");

                    // ProduceTicket for barcodes is always added, even without a barcode scanner.
                    // Reading barcodes requires the scanner.
                    caps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.BarCode);

                    if (_theDevice.HasBarcodeScanner) {
                        caps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.BarCode);
                    }

                    if (bll) {
                        caps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TICKET_PAPER);
                        caps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TICKET_SWATCH);
                        caps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TICKET_CARD);

                        // Erasing is announced only for the media type held in TICKET_PAPER.
                        caps.AddDeviceFunctionality(DeviceFunction.EraseTicket, TICKET_PAPER);

                        caps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TICKET_PAPER);
                        caps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TICKET_SWATCH);
                        caps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TICKET_CARD);
                    }

                    // equipment

                    var deviceEquipment = DeviceEquipment.None;
                    deviceEquipment |= DeviceEquipment.PrintHead;

                    if (_theDevice.HasBarcodeScanner) {
                        deviceEquipment |= DeviceEquipment.CrosswiseBarcodeReader;
                    }
                    if (bll) {
                        deviceEquipment |= DeviceEquipment.KeycardReader;
                        deviceEquipment |= DeviceEquipment.SwatchReader;
                    }
                    // The Tray equipment flag comes from the TrayCount property, while the tray
                    // flags and feed positions below come from GetTrayCount().
                    if (_theDevice.TrayCount > 0) {
                        deviceEquipment |= DeviceEquipment.Tray;
                    }

                    caps.Equipment = deviceEquipment;


                    // tray equipment

                    var trayEquipment = TrayEquipment.None;
                    var trayCount = _theDevice.GetTrayCount();

                    // Only counts 1..3 map to trays. Any other count gives no tray flags and
                    // Manual as the only feed position, while caps.TrayCount keeps the raw count.
                    if (trayCount == 1) {
                        trayEquipment |= TrayEquipment.Tray1;
                    } else if (trayCount == 2) {
                        trayEquipment |= TrayEquipment.Tray1;
                        trayEquipment |= TrayEquipment.Tray2;
                    } else if (trayCount == 3) {
                        trayEquipment |= TrayEquipment.Tray1;
                        trayEquipment |= TrayEquipment.Tray2;
                        trayEquipment |= TrayEquipment.Tray3;
                    }

                    caps.TrayEquipment = trayEquipment;
                    caps.TrayCount = _theDevice.GetTrayCount();

                    // ticket feed position support

                    var ticketFeedPositions = new List<TicketPosition>();
                    ticketFeedPositions.Add(TicketPosition.Manual);

                    trayCount = _theDevice.GetTrayCount();
                    if (trayCount == 1) {
                        ticketFeedPositions.Add(TicketPosition.Tray1);
                    } else if (trayCount == 2) {
                        ticketFeedPositions.Add(TicketPosition.Tray1);
                        ticketFeedPositions.Add(TicketPosition.Tray2);
                    } else if (trayCount == 3) {
                        ticketFeedPositions.Add(TicketPosition.Tray1);
                        ticketFeedPositions.Add(TicketPosition.Tray2);
                        ticketFeedPositions.Add(TicketPosition.Tray3);
                    }

                    caps.TicketFeedPositions = ticketFeedPositions;

                    // ticket eject positions

                    var ticketEjectPositions = new List<TicketPosition>();
                    ticketEjectPositions.Add(TicketPosition.FrontTray);

                    caps.TicketEjectPositions = ticketEjectPositions;

                    caps.PrintingCaps = this.CreateTicketPrinterCapabilities();
                }
            }
            return caps;
        }

        /// <summary>
        /// handles device connect action
        /// </summary>
        protected override void OnDeviceConnected() {
            base.OnDeviceConnected();

            ResetBitmapCache();

            // only call InitPrinter() and InitBll4() in case that the cox70Tx is not in DOWNLOAD mode
            if (_theDevice.DeviceState != Devices.DeviceState.Download) {
                _theDevice.InitPrinter();
                _theDevice.InitBll4();
            }
        }

        /// <summary>
        /// handles device initialized action
        /// </summary>
        protected override void OnDeviceInitialized() {
            base.OnDeviceInitialized();

            // only call IsTicketInserted() & EjectTicket() in case that the cox70Tx is not in DOWNLOAD mode
            if (_theDevice.DeviceState != Devices.DeviceState.Download) {
                // the modules Printing, BLL are in an usable state
                if (_theDevice.IsTicketInserted()) {
                    _theDevice.EjectTicket();
                }
            }
        }

        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args) {
            // tracing
            if (args.DataCarrier != null) {
                Diagnostics.Trace.Write("Cox70TxDeviceSO.OnDataCarrierRead: " + args.DataCarrier.Xml, Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");
            }
            // event handling
            EventsHelper.FireAsync(DataCarrierRead, this, args);
        }

        /// <summary>
        /// Returns at most one position. It returns an empty array when the needed equipment is
        /// missing or the media type is not handled. Passing that empty array on to ReadDataCarrier
        /// fails in GetBll4ReadUnit with an ArgumentException.
        /// </summary>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType) {
            var readPositions = new DataCarrierReadWritePosition[] {};

            switch (ticketMediaType) {
            case TicketMediaType.BarCode:
                if ((this.Capabilities.Equipment & DeviceEquipment.CrosswiseBarcodeReader) != 0 ||
                        (this.Capabilities.Equipment & DeviceEquipment.LengthwiseBarcodeReader) != 0) {
                    readPositions = new [] {
                        DataCarrierReadWritePosition.BarcodeScanner
                    };
                }
                break;
            case TicketMediaType.KeyTicket:
            case TicketMediaType.Swatch:
                if ((this.Capabilities.Equipment & DeviceEquipment.KeycardReader) != 0) {
                    readPositions = new[] {
                        DataCarrierReadWritePosition.InternalAntenna
                    };
                }
                break;
            case TicketMediaType.KeyCard:
                if ((this.Capabilities.Equipment & DeviceEquipment.SwatchReader) != 0) {
                    readPositions = new[] {
                        DataCarrierReadWritePosition.ExternalAntenna
                    };
                }
                break;
            }
            return readPositions;
        }

#pragma warning disable 108, 114
        /// <summary>
        /// [OBSOLETE / INTERNAL] use property 'DeviceConfig.ChipIds' in order to set/update enabled chip ids
        /// </summary>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds {
            get {
                return _theDevice.Bll4Device.EnabledChipIds;
            }
        }
#pragma warning restore 108, 114

        #region [AutoScan]
        /// <summary>
        /// [Internal] observes parallel interface for transponder
        /// requires data carrier (transponder) indications to function properly
        /// </summary>
        private Bll4.ReadUnit AutoScan3(Bll4.ReadUnit readUnit, int timeout) {
            // DEFINIERTE VORAUSSETZUNGEN: Der Barcode laeuft ein.

            var scannedType = Bll4.ReadUnit.None;
            var start = DateTime.Now;

            // Polls every 33 ms until a carrier is found or the timeout expires, and returns a
            // single unit or None. The external antenna is checked first, so a card there wins
            // over a ticket in the read slot. The do/while runs at least one poll even with a
            // timeout of 0.
            do {
                if ((readUnit & Bll4.ReadUnit.ExternalAntenna) != 0 && _bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
                    scannedType = Bll4.ReadUnit.ExternalAntenna;
                    break;
                    // ist die Funkkarte am Drucker erkannt stoppen wir die Iteration
                }

                //   ohne Barcode ist der Aufruf hier sinnfrei!
                // auch auf einen evtl. Einwurf des Tickets warten!
                if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0 || (readUnit & Bll4.ReadUnit.Barcode) != 0) {
                    var ticketIsThere = _theDevice.IsTicketInReadPosition();
                    if (ticketIsThere) {
                        // Karte erkannt?
                        var itemRead = Bll4.ReadUnit.None;

                        // A single requested unit is trusted as reported by the ticket sensor.
                        // When both Barcode and InternalAntenna are requested, the internal
                        // antenna is asked. If it sees no carrier, the item is treated as a
                        // barcode ticket.
                        if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0 && (readUnit & Bll4.ReadUnit.Barcode) == 0) {
                            // Karte im Karteneinwurf erkannt
                            itemRead = Bll4.ReadUnit.InternalAntenna;
                        } else if ((readUnit & Bll4.ReadUnit.Barcode) != 0 && (readUnit & Bll4.ReadUnit.InternalAntenna) == 0) {
                            itemRead = Bll4.ReadUnit.Barcode;
                        } else {
                            // es ist irgendwas im Leser, also karte oder einlaufender barcode (das powerchip sensor erkennt beide)
                            if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna)) {
                                // festellt, dass es kein einlaufender Barcode ist!
                                itemRead = Bll4.ReadUnit.InternalAntenna;
                            } else {
                                itemRead = Bll4.ReadUnit.Barcode;
                            }

                            // auf Barcode- und RF-Leser: Einlaufender Barcode erkannt.
                            // der wird zur Leseposition gebracht.
                            if (Version >= new Version(4, 44, 70)) {
                                // im seltenem Fall eines "zu weit eingelaufenen Tickets" (das kommt vor!),
                                // wird das Ticket um wenige Zentimeter (2 - 3) zurueckgesetzt
                                // und erst dann gelesen.
                                _theDevice.RepositionateTicket();
                            }
                        }
                        // RepositionateTicket runs only in the mixed Barcode+InternalAntenna case,
                        // and only from firmware 4.44.70 on. Single-unit requests read wherever
                        // the ticket stopped.
                        scannedType = itemRead;
                        break;
                        // bei erfolgreichem Scan iterieren wir nicht weiter
                    }
                }

                Thread.Sleep(33); // PC-10 konform setzten, fuer Reader-Kommandos
            } while (!Common.Time.TimeHelper.IsTimeExpired(start, timeout));

            return scannedType;
        }

        /// <summary>
        /// [Internal] observes parallel interface for transponder
        /// requires data carrier (transponder) indications to function properly
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private Bll4.ReadUnit AutoScan3(Cox70Tx.FeedPosition feedPosition, Bll4.ReadUnit readUnit, int timeout) {
            // The caller's timeout becomes the device feed timeout for the duration of the scan.
            // The finally restores both the old feed timeout and the old asynchronous mode,
            // because the scan switches to Extended mode when it feeds. This happens on failure
            // too.
            var itemReadType = Bll4.ReadUnit.None;

            var deviceAsyncMode = _theDevice.AsynchronousMode;
            var oldFeedTimeout = _theDevice.FeedTimeout;

            try {
                _theDevice.ApplyFeedTimeout(timeout);
                itemReadType = this.AutoScan3Impl(feedPosition, readUnit, timeout);
            } finally {
                _theDevice.ApplyFeedTimeout(oldFeedTimeout);
                _theDevice.SetAsynchronousMode(deviceAsyncMode);
            }
            return itemReadType;
        }

        /// <summary>
        /// [Internal] observes parallel interface for transponder
        /// requires data carrier (transponder) indications to function properly
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private Bll4.ReadUnit AutoScan3Impl(Cox70Tx.FeedPosition feedPosition, Bll4.ReadUnit readUnit, int timeout) {
            var itemReadType = Bll4.ReadUnit.None;

            // barcode reader and asynchronous operation

            // - reader - from front                                        - timeout  5500
            // - from tray1 with barcode reader                             - timeout  5500
            // - from tray1 without barcode reader                          - timeout  timeout
            // - from tray2 with barcode reader                             - timeout  5500
            // - from tray2 without barcode reader                          - timeout  timeout
            // - from tray3 with barcode reader                             - timeout  5500
            // - from tray3 without barcode reader                          - timeout  timeout
            var usedTimeout = timeout;

            // Tray feeds, and the default FeedPosition value, always wait 5500 ms whatever timeout
            // the caller passed. Manual feeding with the internal antenna waits FeedTimeout + 500.
            // The wrapper has just set FeedTimeout to the caller's timeout, so 3000 becomes 3500.
            // Manual barcode-only reads use the caller's timeout unchanged.
            if (feedPosition == default(Cox70Tx.FeedPosition) || feedPosition == Cox70Tx.FeedPosition.Tray1 || feedPosition == Cox70Tx.FeedPosition.Tray2 || feedPosition == Cox70Tx.FeedPosition.Tray3) {
                usedTimeout = 5500; // aus Worst-Case mit angerechnet, dass der Barcode 180mm Weg vom Einlauf zum lesepunkt hat
            } else if (feedPosition == Cox70Tx.FeedPosition.Manual && (readUnit & Bll4.ReadUnit.InternalAntenna) != 0) {
                // RFID from front reserve 500 ms to check a early card insertion
                usedTimeout = _theDevice.FeedTimeout + 500;
            }

            var readUnitWithoutExternal = readUnit & ~Bll4.ReadUnit.ExternalAntenna;
            var readUnitExternal = readUnit & Bll4.ReadUnit.ExternalAntenna;

            // wir wollen keinen externe RFID-Antenne, wenn Ticket von Tray1, Tray2, Tray3 geholt wird.
            if (feedPosition == default(Cox70Tx.FeedPosition) || feedPosition == Cox70Tx.FeedPosition.Tray1 || feedPosition == Cox70Tx.FeedPosition.Tray2 || feedPosition == Cox70Tx.FeedPosition.Tray3) {
                // The external antenna is ignored for tray feeds, so a card held at the external
                // antenna cannot end a tray scan.
                readUnitExternal = Bll4.ReadUnit.None;
            }

            var deviceFeeded = false;

            var startTime = DateTime.Now;

            do {
                if ((readUnitExternal != Bll4.ReadUnit.None) && _bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
                    itemReadType = Bll4.ReadUnit.ExternalAntenna;
                    break;
                    // ist die Funkkarte am Drucker erkannt stoppen wir die Iteration
                }

                //   ohne Barcode ist der Aufruf hier sinnfrei!
                // auch auf einen evtl. Einwurf des Tickets warten!
                if (readUnitWithoutExternal != Bll4.ReadUnit.None) {
                    // auch auf einen evtl. Einwurf des Tickets warten!
                    var ticketIsThere = _theDevice.IsTicketInReadPosition();
                    if (ticketIsThere) {
                        // Karte erkannt?
                        var itemRead = Bll4.ReadUnit.None;

                        if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0 && (readUnit & Bll4.ReadUnit.Barcode) == 0) {
                            // Karte im Karteneinwurf erkannt
                            itemRead = Bll4.ReadUnit.InternalAntenna;
                        } else if ((readUnit & Bll4.ReadUnit.Barcode) != 0 && (readUnit & Bll4.ReadUnit.InternalAntenna) == 0) {
                            itemRead = Bll4.ReadUnit.Barcode;
                        } else {
                            // es ist irgendwas im Leser, also karte oder einlaufender barcode (das powerchip sensor erkennt beide)
                            if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna)) {
                                // festellt, dass es kein einlaufender Barcode ist!
                                itemRead = Bll4.ReadUnit.InternalAntenna;
                            } else {
                                itemRead = Bll4.ReadUnit.Barcode;
                            }

                            // auf Barcode- und RF-Leser: Einlaufender Barcode erkannt.
                            // der wird zur Leseposition gebracht.
                            if (Version >= new Version(4, 44, 70)) {
                                // im seltenem Fall eines "zu weit eingelaufenen Tickets" (das kommt vor!),
                                // wird das Ticket um wenige Zentimeter (2 - 3) zurueckgesetzt
                                // und erst dann gelesen.
                                _theDevice.RepositionateTicket();
                            }
                        }
                        itemReadType = itemRead;
                        break;
                        // bei erfolgreichem Scan iterieren wir nicht weiter
                    }
                    // The feed is issued only once, on the first pass where nothing is at the read
                    // position yet. The loop then keeps polling while the device transports the
                    // ticket in Extended asynchronous mode. If only the external antenna was
                    // requested, no feed is ever issued.
                    if (!deviceFeeded) {
                        // ein Einzug soll wenn er stattfindet, auch im asynchronen Modus erfolgen.
                        _theDevice.SetAsynchronousMode(Cox70Tx.AsyncMode.Extended);
                        _theDevice.FeedTicket(feedPosition);
                        deviceFeeded = true;
                    }
                }

                Thread.Sleep(33); // PC-10 konform setzten, fuer Reader-Kommandos
            } while (!Common.Time.TimeHelper.IsTimeExpired(startTime, usedTimeout));

            // This is reached only when a feed was issued and the loop ended before the time ran
            // out, that is, when something was detected.
            if (deviceFeeded && !Common.Time.TimeHelper.IsTimeExpired(startTime, usedTimeout)) {
                if (feedPosition == Cox70Tx.FeedPosition.Manual && itemReadType == Bll4.ReadUnit.ExternalAntenna) {
                    // A card found at the external antenna during a manual feed triggers
                    // MoveTicket(1) before returning.
                    _theDevice.MoveTicket(1);
                } else if (feedPosition == default(Cox70Tx.FeedPosition) || feedPosition == Cox70Tx.FeedPosition.Tray1 || feedPosition == Cox70Tx.FeedPosition.Tray2 || feedPosition == Cox70Tx.FeedPosition.Tray3) {
                    if (itemReadType == Bll4.ReadUnit.ExternalAntenna) {
                        Thread.Sleep(Common.Time.TimeHelper.GetRemainingTime(startTime, usedTimeout));
                    }
                }
            }
            return itemReadType;
        }
        #endregion

        /// <summary>
        /// retryCountMax is the total number of attempts. A value of 0 or less runs none and
        /// returns null, which the callers turn into NoDataCarrierRead. Each failure waits 200 ms,
        /// including the last one, and only the last exception is rethrown.
        /// </summary>
        private DataCarrier ReadBarcode(int position, int height, int retryCountMax) {
            DataCarrier dataCarrier = null;

            Exception caughtEx = null;

            for (var iter = 0; iter < retryCountMax; iter++) {
                try {
                    caughtEx = null;

                    // The barcode is always read as I2of5 at the fixed position and height. On a
                    // read error, the device is asked to move the ticket to the print position.
                    var barcodeData = _theDevice.ReadBarcode(position, height, Cox70Tx.ReadBarcodeErrorAction.MoveTicketToPrintPosition);
                    var identification = IdentificationHelper.CreateBarcodeTicketIdentification(barcodeData, BarcodeSymbology.Interleaved2Of5);

                    dataCarrier = new DataCarrier(identification, DataCarrierReadWritePosition.BarcodeScanner);
                    dataCarrier.AddNewBarcodeLayer(LayerAction.Read, BarcodeSymbology.Interleaved2Of5, 0, position, height, BarcodeDirection.Unknown, TicketSide.Front, barcodeData);
                } catch (Exception ex) {
                    Thread.Sleep(200);
                    caughtEx = ex;
                    continue;
                }
                break;
            }

            if (caughtEx != null) {
                throw caughtEx;
            }
            return dataCarrier;
        }

        private DataCarrier ReadDcImplStandard(Bll4.Technology bll4Technology, Bll4.ReadUnit bll4ReadUnit, Bll4.ReadFlags bll4ReadOptions, int retryCountMax) {
            DataCarrier dataCarrier = null;

            // The exact comparison works because the scan returns a single unit. Technology and
            // read flags are ignored for barcodes.
            if (bll4ReadUnit == Bll4.ReadUnit.Barcode) {
                dataCarrier = this.ReadBarcode(Constants.BarcodeReadPosition, Constants.BarcodeReadHeight, retryCountMax);
            } else {
                dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(bll4Technology, bll4ReadUnit, bll4ReadOptions, Bll4.SecureFlags.None, retryCountMax);
            }
            return dataCarrier;
        }

        private DataCarrier ReadDcImplSerialNumberOnly(Bll4.ReadUnit bll4ReadUnit, int readRetryCount) {
            DataCarrier dataCarrier = null;

            if (bll4ReadUnit == Bll4.ReadUnit.Barcode) {
                dataCarrier = this.ReadBarcode(Constants.BarcodeReadPosition, Constants.BarcodeReadHeight, readRetryCount);
            } else {
                dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(bll4ReadUnit, Bll4.SecureFlags.None, readRetryCount);
            }

            return dataCarrier;
        }

        /// <summary>
        /// reads a data carrier with the given read parameters
        /// </summary>
        /// <param name="readParams">parameters which specify how to read the data carrier</param>
        /// <param name="timeout">timeout in ms after which this method gives up waiting for a data carrier ticket</param>
        /// <returns>a reference to the data carrier info object</returns>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout) {
            if (readParams == null) {
                throw new ArgumentNullException("readParams");
            }
            if (readParams.Technology == DataCarrierTechnology.None) {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }
            return ReadDataCarrierImpl(readParams, timeout);
        }

        /// <summary>
        /// No feed is issued here; this only waits for a ticket or card to reach a reader. A scan
        /// timeout raises NoTicket outside the try, so it is not wrapped.
        /// </summary>
        private DataCarrierReadResult ReadDataCarrierImpl(DataCarrierReadParams readParams, int timeout) {
            var dcReadResult = new DataCarrierReadResult();

            var bll4ReadUnit = GetBll4ReadUnit(readParams.ReadPositions);
            var scannedReadUnit = AutoScan3(bll4ReadUnit, timeout);

            if (scannedReadUnit == Bll4.ReadUnit.None) {
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            try {
                DataCarrier dataCarrier = null;

                // RetriesOnError is passed on as the total attempt count.
                var readRetryCount = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly) {
                    dataCarrier = ReadDcImplSerialNumberOnly(scannedReadUnit, readRetryCount);
                } else {
                    var bll4Technology = GetBll4Technology(readParams.Technology);
                    var bll4ReadOptions = GetBll4ReadFlags(readParams);

                    dataCarrier = ReadDcImplStandard(bll4Technology, scannedReadUnit, bll4ReadOptions, readRetryCount);
                }

                // This NoDataCarrierRead passes the catches below unchanged, because they catch
                // only the device-specific exception types.
                if (dataCarrier == null) {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }

                dcReadResult.AssignDataCarrier(dataCarrier);

                // skip this in case that we are in a ticket production 
                if (_productionContext == null && readParams.Eject) {
                    if (this.IsTicketInPosition(TicketPosition.Internal)) {
                        this.Eject();
                    }
                }
            } catch (Cox70TxDeviceException e) {
                // Only the BarcodeData error code becomes TicketWithoutCoding. Every other device
                // error becomes DataCarrierReadError.
                if (scannedReadUnit != Bll4.ReadUnit.None && e.Cox70TxErrorCode == Cox70TxErrorCode.BarcodeData) {
                    throw new DeviceException(DeviceErrorCode.TicketWithoutCoding, e);
                } else {
                    throw new DeviceException(DeviceErrorCode.DataCarrierReadError, e);
                }
            } catch (Bll4DeviceException e) {
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, e);
            }
            return dcReadResult;
        }

        /// <summary>
        /// reads a data carrier with the given read parameters
        /// </summary>
        /// <param name="feedParams">parameters which specify ticket transport behavior</param>
        /// <param name="readParams">parameters which specify how to read the data carrier</param>
        /// <param name="timeout">timeout in ms after which this method gives up waiting for a data carrier ticket</param>
        /// <returns>a reference to the data carrier info object</returns>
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

            // Internal means the ticket is already in the device, so the path without a feed is
            // used.
            if (feedParams.FeedPosition == TicketPosition.Internal) {
                return this.ReadDataCarrierImpl(readParams, timeout);
            } else {
                return ReadDataCarrierImpl(feedParams, readParams, timeout);
            }
        }

        private DataCarrierReadResult ReadDataCarrierImpl(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            var dcReadResult = new DataCarrierReadResult();

            var feedPos = GetCox70TxFeedPosition(feedParams.FeedPosition);
            var bll4ReadUnit = GetBll4ReadUnit(readParams.ReadPositions);

            var scannedReadUnit = AutoScan3(feedPos, bll4ReadUnit, timeout);

            if (scannedReadUnit == Bll4.ReadUnit.None) {
                // print out somewhat better suited error message
                if (feedParams.FeedPosition == TicketPosition.Tray1 || feedParams.FeedPosition == TicketPosition.Tray2 || feedParams.FeedPosition == TicketPosition.Tray3) {
                    throw new DeviceException(DeviceErrorCode.TicketFeedError);
                } else {
                    throw new DeviceException(DeviceErrorCode.NoTicket);
                }
            }

            try {
                DataCarrier dataCarrier = null;

                var readRetryCount = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly) {
                    dataCarrier = ReadDcImplSerialNumberOnly(scannedReadUnit, readRetryCount);
                } else {
                    var bll4Technology = GetBll4Technology(readParams.Technology);
                    var bll4ReadOptions = GetBll4ReadFlags(readParams);

                    dataCarrier = ReadDcImplStandard(bll4Technology, scannedReadUnit, bll4ReadOptions, readRetryCount);
                }

                if (dataCarrier == null) {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }

                dcReadResult.AssignDataCarrier(dataCarrier);

                // skip this in case that we are in a ticket production 
                if (_productionContext == null && readParams.Eject) {
                    if (this.IsTicketInPosition(TicketPosition.Internal)) {
                        this.Eject();
                    }
                }
            } catch (Cox70TxDeviceException e) {
                if (scannedReadUnit != Bll4.ReadUnit.None && e.Cox70TxErrorCode == Cox70TxErrorCode.BarcodeData) {
                    throw new DeviceException(DeviceErrorCode.TicketWithoutCoding, e);
                } else {
                    throw new DeviceException(DeviceErrorCode.DataCarrierReadError, e);
                }
            } catch (Bll4DeviceException e) {
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, e);
            }
            return dcReadResult;
        }

        /// <summary>
        /// checks if data carrier is present
        /// </summary>
        /// <param name="antenna">antenna position to check</param>
        /// <returns>true - present, false - not present</returns>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna) {
            var isDataCarrierPresent = false;
            var bll4ReadPosition = GetBll4ReadUnit(new[] { antenna });

            isDataCarrierPresent = _bll4DataCarrierAccess.IsDataCarrierPresent(bll4ReadPosition);
            return isDataCarrierPresent;
        }

        /// <summary>
        /// writes the given data carrier object (can implicitly invoke a ticket print operation)
        /// </summary>
        /// <param name="dataCarrier">data carrier containing write information</param>
        public void WriteDataCarrier(DataCarrier dataCarrier) {
            if (dataCarrier == null) {
                throw new ArgumentNullException("dataCarrier");
            }
            // Without write parameters, chip layers are written without verification.
            this.WriteDataCarrierImpl(dataCarrier, false);
        }

        /// <summary>
        /// writes the given data carrier object (can implicitly invoke a ticket print operation)
        /// </summary>
        /// <param name="dataCarrier">data carrier containing write information</param>
        /// <param name="writeParams">parameters which specify how to write the data carrier</param>
        public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams) {
            if (dataCarrier == null) {
                throw new ArgumentNullException("dataCarrier");
            }
            if (writeParams == null) {
                throw new ArgumentNullException("writeParams");
            }

            // verify
            var verifyBll = this.MyActiveConfig.VerifyBll;
            // The single Verify value, when set, overrides both the chip and the barcode defaults
            // from the configuration.
            if (writeParams.Verify != null) {
                verifyBll = writeParams.Verify.Value;
            }

            var verifyBarcode = this.MyActiveConfig.VerifyBarcode;
            if (writeParams.Verify != null) {
                verifyBarcode = writeParams.Verify.Value;
            }

            // The barcode verify flag is kept only inside a production and only for barcode
            // identifications. Outside a production, the print calls always pass false.
            if (this._productionContext != null) {
                var barcodeIdent = dataCarrier.Identification as BarcodeTicketIdentification;
                if (barcodeIdent != null) {
                    this._productionContext.VerifyBarcode = verifyBarcode;
                }
            }
            this.WriteDataCarrierImpl(dataCarrier, verifyBll);
        }

        private void WriteDataCarrierImpl(DataCarrier dataCarrier, bool verify) {
            // Chip layers are written before the barcode, and only for DataCarrierDescriptor
            // identifications. For other identifications the pending chip updates are traced and
            // dropped, and the barcode is still sent.
            if (dataCarrier.HasPendingLayerUpdates(typeof(RFLayer), typeof(FreeSpaceLayer), typeof(MifareLayer))) {
                if (dataCarrier.Identification is DataCarrierDescriptor) {
                    _bll4DataCarrierAccess.Write(dataCarrier, verify);
                } else {
                    Diagnostics.Trace.Write("Cox70TxDeviceSO.WriteDataCarrierImpl() - pending updates detected that cannot be written to the data carrier!!!", Diagnostics.TraceLevel.Warning, "Cox70Tx", "CDL");
                }
            }

            // barcode data is handled asynchronously e.g. after the ticket has been inserted
            this.SendBarcodeLayer(dataCarrier);
        }

        private void SendBarcodeLayer(DataCarrier dataCarrier) {
            var barcodeLayerList = dataCarrier.RetrieveLayers<BarcodeLayer>(LayerAction.Create);

            // Only write layers with data are sent. Empty layers are skipped silently here, while
            // the single-layer overload rejects them.
            foreach (var barcodeLayer in barcodeLayerList) {
                if (barcodeLayer.GetData().Length > 0) {
                    SendBarcodeLayer(barcodeLayer);
                }
            }
        }

        private void SendBarcodeLayer(BarcodeLayer barcodeLayer) {
            if (barcodeLayer == null) {
                throw new ArgumentException("no barcode data found", "barcodeBlock");
            }
            // A layer with another symbology throws after any earlier layers have already been
            // drawn.
            if (barcodeLayer.BarcodeSymbology != BarcodeSymbology.Interleaved2Of5) {
                throw new ArgumentException("invalid barcode symbology", "barcodeBlock");
            }
            if (barcodeLayer.GetData().Length == 0) {
                throw new ArgumentException("invalid barcode length", "barcodeBlock");
            }

            var printerCaps = this.Capabilities.PrintingCaps;

            var barcodeBlock = GetCox70TxBarcodeBlock(barcodeLayer.GetData(), barcodeLayer.WritePosition, printerCaps);
            if (barcodeBlock != null) {
                // The barcode is drawn into the device right away, even inside a production. The
                // marker set below is later passed to PrintBWBuffer by ProduceNowImpl.
                _theDevice.DrawBarcode(barcodeBlock);

                // skip this in case that we are in a ticket production 
                // will be printet together with image data
                // barcode verification will be done in the device print operation
                if (_productionContext != null) {
                    _productionContext.BarcodeData = new Cox70Tx.BarcodeVerificationData(Rectangle.Empty, string.Empty);
                }
            }
        }

        /// <summary>
        /// Inside a production, a non-fast erase runs immediately. A fast erase is only recorded as
        /// EraseBeforePrint and Metamorphosis flags, with its raw intensity converted later in
        /// ProduceNow. A deferred erase leaves Ejected false.
        /// </summary>
        private TicketEraseResult EraseTicketImpl(TicketEraseParams eraseParams) {
            if (eraseParams == null) {
                throw new ArgumentNullException("eraseParams", "The specified erase params must not be a null reference!");
            }

            var eraseResult = new TicketEraseResult();

            // wenn wir in einem 'ProductionContext' sind, darf keine ticket bewegung stattfinden!
            if (this._productionContext != null) {
                // ticketbewegung findet im produktionsmodus nur in dem all statt,
                // wenn es die "metamorphose" ist und zusaetzlich schnelles loeschen.

                // die fehlende option wird kuenstlich erzeugt, indem man die standardwerte aus der config benutzt
                TicketEraseMode eraseMode = this.MyActiveConfig.EraseMode;
                if (eraseParams.EraseMode != null) {
                    eraseMode = eraseParams.EraseMode.Value;
                }

                // The erase mode comes from the parameters when given, otherwise from the
                // configuration.
                if (eraseMode != TicketEraseMode.Fast) {
                    // normales (vollstaendiges) loeschen findet sofort statt!
                    this.EraseTicketUncovered(eraseParams);

                    eraseResult.Ejected = eraseParams.Eject;
                } else {
                    this._productionContext.EraseBeforePrint = true;
                    this._productionContext.Metamorphosis = eraseMode == TicketEraseMode.Fast;

                    // sollte eine neue loeschintensitaet angegeben sein
                    // ist diese ebenfalls im wirkenden context zu setzen!
                    if (eraseParams.EraseIntensity != null) {
                        this._productionContext.EraseIntensity = eraseParams.EraseIntensity.Value;
                    }
                }
            } else {
                // normaler betrieb, wir koennen uneingeschraenkt loeschen!
                this.EraseTicketUncovered(eraseParams);
                eraseResult.Ejected = eraseParams.Eject;
            }
            return eraseResult;
        }

        private void EraseTicketUncovered(TicketEraseParams eraseParams) {
            // The saved value is already in device units, so it is restored without conversion.
            // Only the normal erase strobe time is changed; the metamorphosis erase strobe time
            // keeps its configured value.
            var oldEraseStrobeTime = this._theDevice.EraseIntensity;

            try {
                // wenn eine angeforderte Loeschintensitaet in den "erase properties"
                // gesetzt wurde, ist sie hier als erstes wirksam zu setzen.
                if (eraseParams.EraseIntensity != null) {
                    var eraseIntensity = GetCox70TxEraseIntensity(eraseParams.EraseIntensity.Value);
                    this._theDevice.AdjustEraseStrobeTime(eraseIntensity);
                }

                this.EraseTicketUncoveredImpl(eraseParams);
            } finally {
                // vorherigen Wert der Loeschintensitaet, vor eventueller modifikation durch eraseparams, zurueckstellen
                this._theDevice.AdjustEraseStrobeTime(oldEraseStrobeTime);
            }
        }

        private void EraseTicketUncoveredImpl(TicketEraseParams eraseParams) {
            if (eraseParams.EraseRange != null) {
                // CDL-Parameter
                var top_mm = eraseParams.EraseRange.LowerBound;
                var bottom_mm = eraseParams.EraseRange.UpperBound;

                // BOA-Parameter (BOA: von Unten nach Oben)

                // BOA-Parameter: von unten nach oben gerechnet
                var bottomOffset_mm = 86f - bottom_mm;
                // Both bounds are mirrored against 86 mm, converted to dots with the vertical
                // resolution, truncated, and then lowered by 20. At 300 dpi, a range of 10..30
                // gives bottom 56 mm → 661 - 20 = 641 and top 76 mm → 897 - 20 = 877, so the
                // device receives 641 and 877.
                var topOffset_mm = 86f - top_mm;

                // BOA-Paratemer: mm In Bytes
                var bottomOffset_bytes = -20 + (int)(bottomOffset_mm * this._theDevice.VerticalResolution / 25.4f);
                var topOffset_bytes = -20 + (int)(topOffset_mm * this._theDevice.VerticalResolution / 25.4f);

                // werte normalisieren
                bottomOffset_bytes = Math.Max(0, bottomOffset_bytes);
                bottomOffset_bytes = Math.Min(1023, bottomOffset_bytes);
                topOffset_bytes = Math.Max(0, topOffset_bytes);
                topOffset_bytes = Math.Min(1023, topOffset_bytes);

                // einzelnen erasebalken erstellen
                if (bottomOffset_bytes != topOffset_bytes) {
                    // es handelt sich um eine echte Range (von .. bis)
                    var eraseParam = Cox70Tx.EraseCmdOptions.Range;

                    if (eraseParams.Eject) {
                        eraseParam |= Cox70Tx.EraseCmdOptions.Eject;
                    }

                    _theDevice.EraseTicket(eraseParam, bottomOffset_bytes, topOffset_bytes);
                } else {
                    // es liegen 2 gleiche Werte vor (von = bis)
                    var eraseParam = Cox70Tx.EraseCmdOptions.Range;

                    if (eraseParams.Eject) {
                        eraseParam |= Cox70Tx.EraseCmdOptions.Eject;
                    }

                    // der kuenstliche 0..1 Parameter ist die Eigenart des Cox70Tx
                    _theDevice.EraseTicket(eraseParam, 0, 1);
                }
            } else {
                // ganzes ticket loeschen
                var eraseParam = Cox70Tx.EraseCmdOptions.None;

                if (eraseParams.Eject) {
                    eraseParam |= Cox70Tx.EraseCmdOptions.Eject;
                }

                // Without a range, the whole 0..1023 span is erased, and the Range option is not
                // set.
                _theDevice.EraseTicket(eraseParam, 0, 1023);
            }
        }

        /// <summary>
        /// erases a ticket
        /// </summary>
        /// <param name="eraseParams">parameters which specify erasing behavior</param>
        /// <returns>info about what happend during the erase operation (e.g. if a ticket has been ejected)</returns>
        public TicketEraseResult EraseTicket(TicketEraseParams eraseParams) {
            // Loops on DeviceWarmingUp. The handler is offered Retry/Cancel: Retry repeats with
            // warmup unchanged, Cancel switches warmup off and repeats, and any other answer
            // rethrows. The loop repeats as long as the handler keeps answering. Every other error
            // is rethrown at once.
            var eraseResult = new TicketEraseResult();

            var bWarmUpEnabled = _theDevice.IsPreheatingEnabled();
            var warmUpIsKicking = false;

            try {
                do {
                    try {
                        warmUpIsKicking = false;
                        eraseResult = this.EraseTicketImpl(eraseParams);
                    } catch (DeviceException e) {
                        // filter 'resuce' GUI events
                        // we expect the head thermoresistance is still out of bounds and simply retry printing
                        if (e.Error == DeviceErrorCode.DeviceWarmingUp) {
                            var eventArgs = new ErrorDetectedEventArgs(this, e, MessageBoxButtons.RetryCancel);
                            OnErrorDetected(eventArgs); // throws an exception if its handler detects an show stopper

                            if (eventArgs.DialogResult == DialogResult.Retry) {
                                warmUpIsKicking = true;
                                continue;
                            } else if (eventArgs.DialogResult == DialogResult.Cancel) {
                                // disable warmup for further erase/print cycles
                                _theDevice.EnablePrinterWarmUp(false);
                                warmUpIsKicking = true;
                                continue;
                            } else {
                                throw;
                            }
                        }
                        throw;
                    }
                } while (warmUpIsKicking);
            } finally {
                // restore prev state
                _theDevice.EnablePrinterWarmUp(bWarmUpEnabled);
            }
            return eraseResult;
        }

        /// <summary>
        /// gets ticket printer capabilities of the device instance
        /// </summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities {
            get {
                return this.Capabilities.PrintingCaps;
            }
        }

        private TicketPrinterCapabilities CreateTicketPrinterCapabilities() {
            return new TicketPrinterCapabilities {
                BitsPerPixel = _theDevice.BitsPerPixel,
                Width = _theDevice.Width,
                Height = _theDevice.Height,
                HorizontalResolution = _theDevice.HorizontalResolution,
                VerticalResolution = _theDevice.VerticalResolution,
                HorizontalOffset = _theDevice.PhysicalOffset.X,
                VerticalOffset = _theDevice.PhysicalOffset.Y,
                ValidPrintIntensities = new Range<float>(50, 150),
                ValidEraseIntensities = new Range<float>(50, 150)
            };
        }

        /// <summary>
        /// clears the internal print buffer
        /// </summary>
        public void ClearPrintBuffer() {
            _theDevice.ClearBWBuffer();
        }

        /// <summary>
        /// sends a monochrome bitmap to the ticket printers print buffer
        /// </summary>
        /// <param name="imprint">monochrome bitmap to store in ticket printers buffer</param>
        public void UpdatePrintBuffer(Bitmap imprint) {
            // The buffer is not cleared before the bitmap is sent, unlike in the non-production
            // PrintTicket(Bitmap, ...).
            if (imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            // The size is checked against the printing caps before dithering, so an oversized
            // bitmap reaches neither DitherBitmap nor the device.
            if (imprint.Size.Width > this.Capabilities.PrintingCaps.Width || imprint.Size.Height > this.Capabilities.PrintingCaps.Height) {
                // get rid of wrong 'object disposed' exception
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "invalid bitmap height and/or width: received [{0}, {1}], expected max: [{2}, {3}]", imprint.Size.Width, imprint.Size.Height, this.Capabilities.PrintingCaps.Width, this.Capabilities.PrintingCaps.Height));
            }

            // make image monochrome
            DeviceHelper.DitherBitmap(imprint);

            // send data to device
            _theDevice.SendPrintData(imprint);
        }

        /// <summary>
        /// initiates a ticket print operation
        /// </summary>
        /// <param name="printParams">parametes which control printing behavior</param>
        /// <returns>info about what happend during the print operation (e.g. if a ticket has been ejected)</returns>
        public TicketPrintResult PrintTicket(TicketPrintParams printParams) {
            if (printParams == null) {
                throw new ArgumentNullException("printParams");
            }

            var printResult = new TicketPrintResult();

            // Inside a production only the intensity is recorded. Printing happens in ProduceNow,
            // and Ejected stays false.
            if (_productionContext != null) {
                // shall we update the print intensity
                if (printParams.PrintIntensity != null) {
                    this._productionContext.PrintIntensity = printParams.PrintIntensity.Value;
                }
            } else {
                // legacy code: eject ticket only!
                var erasePreviously = false;
                var erasePreviouslyFast = false;
                var metamorphosis = false;
                var eject = printParams.Eject;
                var verifyBarcode = false;
                // Eject turns printing off, so the buffer is not printed and the ticket is only
                // ejected.
                var print = !eject;

                // print with barcode
                _theDevice.PrintBWBuffer(new Cox70Tx.BarcodeVerificationData(), erasePreviously, erasePreviouslyFast, metamorphosis, verifyBarcode, print);
                printResult.Ejected = eject;
            }
            return printResult;
        }

        /// <summary>
        /// sends a monochrome image to the ticket printers print buffer and initiates a ticket print operation
        /// </summary>
        /// <param name="imprint">monochrome image</param>
        /// <param name="printParams">information which controls printing behavior</param>
        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams) {
            if (imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            if (printParams == null) {
                throw new ArgumentNullException("printParams");
            }

            if (imprint.Size.Width > this.Capabilities.PrintingCaps.Width || imprint.Size.Height > this.Capabilities.PrintingCaps.Height) {
                // get rid of wrong 'object disposed' exception
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "invalid bitmap height and/or width: received [{0}, {1}], expected max: [{2}, {3}]", imprint.Size.Width, imprint.Size.Height, this.Capabilities.PrintingCaps.Width, this.Capabilities.PrintingCaps.Height));
            }

            // update print buffer (not allowed when inner producution context is active)
            if (_productionContext != null) {
                // setup clear print buffer flag
                _productionContext.ClearPrintBuffer = (printParams.PrintAction & TicketPrintAction.ClearPrintBuffer) != 0;

                // shall we update the print intensity
                if (printParams.PrintIntensity != null) {
                    _productionContext.PrintIntensity = printParams.PrintIntensity.Value;
                }

                // firmware wants this (and also produces wrong prints if buffer is not cleared initially):
                if (_productionContext.ClearPrintBuffer) {
                    _theDevice.ClearBWBuffer();
                }

                // bitmap needs to be 'dithered' in order to print this the right way
                DeviceHelper.DitherBitmap(imprint);

                // send data to device
                _theDevice.SendPrintData(imprint);
            } else {
                this.PrintTicketUncovered(imprint, printParams);
            }
        }

        private void PrintTicketUncovered(Bitmap imprint, TicketPrintParams printParams) {
            // Both print strobe times receive the override, and both are restored to the saved
            // normal print value. As a result, the metamorphosis print strobe time equals the
            // normal one after every call.
            var oldPrintStrobeTime = this._theDevice.PrintIntensity;

            try {
                // wenn eine angeforderte Druckintensitaet in den "print properties"
                // gesetzt wurde, ist sie hier als erstes wirksam zu setzen.
                if (printParams.PrintIntensity != null) {
                    var printIntensity = GetCox70TxPrintIntensity(printParams.PrintIntensity.Value);

                    this._theDevice.AdjustPrintStrobeTime(printIntensity);
                    this._theDevice.AdjustMetamorphosisPrintStrobeTime(printIntensity);
                }

                this.PrintTicketUncoveredImpl(imprint, printParams);
            } finally {
                // vorherigen Wert der Druckintensitaet, vor eventueller modifikation durch printparams, zurueckstellen
                this._theDevice.AdjustPrintStrobeTime(oldPrintStrobeTime);
                this._theDevice.AdjustMetamorphosisPrintStrobeTime(oldPrintStrobeTime);
            }
        }

        private void PrintTicketUncoveredImpl(Bitmap imprint, TicketPrintParams printParams) {
            // clear print buffer (always!)
            _theDevice.ClearBWBuffer();

            // bitmap needs to be 'dithered' in order to print this the right way
            DeviceHelper.DitherBitmap(imprint);

            // send data to device
            _theDevice.SendPrintData(imprint);

            // print date
            // legacy code: eject ticket only!
            var erasePreviously = false;
            var erasePreviouslyFast = false;
            var metamorphosis = false;
            var verifyBarcode = false;
            // The image is still sent when Eject is set, but it is not printed.
            var print = !printParams.Eject;

            _theDevice.PrintBWBuffer(new Cox70Tx.BarcodeVerificationData(), erasePreviously, erasePreviouslyFast, metamorphosis, verifyBarcode, print);
        }

        #region [Testdruck Muster]
        /// <summary>
        /// initiates a ticket print operation of a test card
        /// </summary>
        /// <param name="printParams">information which controls printing behavior</param>
        public void PrintTestCard(TicketTestCardParams printParams) {
            // Test cards are refused while a production is defined.
            if (_productionContext != null) {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            var oldPrintStrobeTime = _theDevice.PrintIntensity;

            try {
                // wenn eine angeforderte Druckintensitaet in den "print properties"
                // gesetzt wurde, ist sie hier als erstes wirksam zu setzen.
                if (printParams.PrintIntensity != null) {
                    // The intensity is cast to int before conversion, so 75.9 becomes 75, which
                    // gives 100.
                    var printIntensity = GetCox70TxPrintIntensity((int)printParams.PrintIntensity.Value);
                    _theDevice.AdjustPrintStrobeTime(printIntensity);
                }

                this.PrintTestCardImpl(printParams);
            } finally {
                // vorherigen Wert der Druckintensitaet, vor eventueller modifikation durch printparams, zurueckstellen
                this._theDevice.AdjustPrintStrobeTime(oldPrintStrobeTime);
            }
        }

        private void PrintTestCardImpl(TicketTestCardParams printParams) {
            // load test pattern
            var cox70TxTestCardNumber = GetCox70TxTestCardNumber(printParams);

            _theDevice.PrintTestCard(cox70TxTestCardNumber);
        }
        #endregion

        #region [Print header]
        private Bitmap lastBitmap;

        /// <summary>
        /// gets or sets the last bitmap object used for printing this might be a null reference if
        /// device is not online or if no bitmap has been set
        /// </summary>
        public Bitmap LastBitmap {
            // The getter returns a new clone each time, which the caller must dispose.
            get {
                if (lastBitmap == null) {
                    return null;
                }
                return (Bitmap)lastBitmap.Clone();
            }
            set {
                // The setter stores its own clone and disposes the previous one. Null only clears
                // the cache.
                if (lastBitmap != null) {
                    lastBitmap.Dispose();
                    lastBitmap = null;
                }
                if (value != null) {
                    lastBitmap = (Bitmap)value.Clone();
                }
            }
        }

        private void ResetBitmapCache() {
            // The cache is cleared on every connect.
            LastBitmap = null;
        }
        #endregion

        #region [ITicketTransporter]
        #region [spec]
        /// <summary>
        /// gets number of trays if the device supports tray positions, number of trays otherwise
        /// </summary>
        public int TrayCount {
            get {
                return _theDevice.TrayCount;
            }
        }

        /// <summary>
        /// positionates the given tray to the ticket feed position
        /// </summary>
        /// <param name="tray">the tray that shall be set to feed position</param>
        public void PositionateTray(TicketPosition tray) {
            // Any position other than a tray sends tray number 0.
            var trayNr = 0;

            if (tray == TicketPosition.Tray1) {
                trayNr = 1;
            } else if (tray == TicketPosition.Tray2) {
                trayNr = 2;
            } else if (tray == TicketPosition.Tray3) {
                trayNr = 3;
            }

            _theDevice.PositionateTray(trayNr, false);
        }

        /// <summary>
        /// determines available positions in the ticket transportation path
        /// </summary>
        public TicketPosition[] AvailablePositions {
            get {
                var list = new List<TicketPosition>();

                // Trays
                list.Add(TicketPosition.Manual);
                // Manual and Internal are always listed. Trays are added only for counts 1..3.
                list.Add(TicketPosition.Internal);

                var trayCount = _theDevice.TrayCount;

                if (trayCount == 1) {
                    list.Add(TicketPosition.Tray1);
                } else if (trayCount == 2) {
                    list.Add(TicketPosition.Tray1);
                    list.Add(TicketPosition.Tray2);
                } else if (trayCount == 3) {
                    list.Add(TicketPosition.Tray1);
                    list.Add(TicketPosition.Tray2);
                    list.Add(TicketPosition.Tray3);
                }
                return list.ToArray();
            }
        }

        /// <summary>
        /// the default eject position
        /// </summary>
        public TicketPosition DefaultEjectPosition {
            get { return TicketPosition.FrontTray; }
        }

        /// <summary>
        /// feeds the ticket from the specified position into the internal eject position
        /// </summary>
        /// <param name="source">the source position to feed the ticket from</param>
        public void Feed(TicketPosition source) {
            switch (source) {
            case TicketPosition.Manual:
                // warten, die Operation dauert je nach Anlagenzustand (hoegchstens 10 Sekunden)
                _theDevice.FeedTicketFromFront();
                break;
            case TicketPosition.Tray1:
            case TicketPosition.Tray2:
            case TicketPosition.Tray3:
                var feedPosition = GetCox70TxFeedPosition(source);
                // warten, die Operation dauert je nach Anlagenzustand (hoegchstens 10 Sekunden)
                _theDevice.FeedTicket(feedPosition);
                break;
            case TicketPosition.Internal:
                break;
            default:
                throw new DeviceException(DeviceErrorCode.MessageInvalidParameter, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid source {0} ", source));
            }
        }

        /// <summary>
        /// feeds the ticket from the specified position into the internal eject position
        /// </summary>
        /// <param name="source">the source position to feed the ticket from</param>
        /// <param name="timeout">timeout</param>
        public void Feed(TicketPosition source, int timeout) {
            // The timeout is used only for manual feeding. Tray feeds ignore it.
            switch (source) {
            case TicketPosition.Manual:
                _theDevice.FeedTicketFromFront(timeout);
                break;
            case TicketPosition.Tray1:
            case TicketPosition.Tray2:
            case TicketPosition.Tray3:
                var feedPosition = GetCox70TxFeedPosition(source);
                _theDevice.FeedTicket(feedPosition);
                break;
            case TicketPosition.Internal:
                break;
            default:
                throw new DeviceException(DeviceErrorCode.MessageInvalidParameter, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid source {0} ", source));
            }
        }

        /// <summary>
        /// takes the ticket from feed parameter position and move this to eject position
        ///
        /// minimizes the feeding operation if location is on the right position
        /// the ticket insertion mechanism will be hold back in that operation (Inserter BLOCK) 
        /// </summary>
        public void Feed(TicketFeedParams feedParams) {
            TicketPosition feedPosition = feedParams.FeedPosition;

            if ((feedParams.FeedOptions & FeedOptions.FastRetract) != 0) {
                if (feedPosition == TicketPosition.Tray1 || feedPosition == TicketPosition.Tray2 || feedPosition == TicketPosition.Tray3) {
                    int trayPos = 0;

                    if (feedPosition == TicketPosition.Tray1) {
                        trayPos = 1;
                    } else if (feedPosition == TicketPosition.Tray2) {
                        trayPos = 2;
                    } else if (feedPosition == TicketPosition.Tray3) {
                        trayPos = 3;
                    }

                    // The tray is positioned only when there is more than one tray. With a single
                    // tray, the feed starts from the current tray.
                    if (this.TrayCount > 1) {
                        _theDevice.PositionateTray(trayPos, false);
                    }
                    _theDevice.FeedTicketFromActualTray(Cox70Tx.TransportOptions.FastRetract);
                    return;
                }
            }
            // Without FastRetract, or for a position that is not a tray, the remaining feed
            // options are ignored.
            this.Feed(feedPosition);
        }

        /// <summary>
        /// ejects the inserted ticket (if any) from the printer in case a new ticket has been 
        /// recognized it will be positioned in print position (if this is configured).
        /// if no new ticket has been inserted the internal ticket will be ejected
        /// </summary>
        public void Eject() {
            // eject internal ticket to default eject position
            this.Eject(TicketPosition.FrontTray);
        }

        /// <summary>
        /// ejects the inserted ticket from printer in case a new ticket has been recognized
        /// it will be positioned in print position (if this is configured).
        /// if no new ticket has been inserted the internal ticket will be ejected
        /// </summary>
        /// <param name="ejectParams">eject parameters</param>
        public void Eject(TicketEjectParams ejectParams) {
            if (ejectParams == null) {
                throw new ArgumentNullException("ejectParams");
            }

            if (ejectParams.EjectPosition != null) {
                this.Eject(ejectParams.EjectPosition.Value);
            } else {
                this.Eject(TicketPosition.FrontTray);
            }
        }

        /// <summary>
        /// transports the ticket from current internal position either in case of detected 
        /// new ticket or by default the internal ticket from the printer to the destination
        /// position in front or to specified tray position on the front side
        /// </summary>
        /// <param name="destination">
        /// specifies position on the front side of the printer for the ticketitem to move to
        /// </param>
        public void Eject(TicketPosition destination) {
            try {
                // Any Transport failure, including an invalid destination, is reported as
                // TicketEjectError with the original as inner exception.
                this.Transport(TicketPosition.Internal, destination);
            } catch (Cox70TxDeviceException e) {
                throw new DeviceException(DeviceErrorCode.TicketEjectError, e);
            } catch (DeviceException e) {
                throw new DeviceException(DeviceErrorCode.TicketEjectError, e);
            }
        }

        /// <summary>
        /// transports the ticket from the specified source position either to the
        /// tray positions on the front side of the printer or inserts the located
        /// ticket in the internal ticket transportation path
        /// </summary>
        /// <param name="source">ticket source position (either front or tray position)</param>
        /// <param name="destination">ticket destination position (either eject or internal)</param>
        /// <param name="options">transport options</param>
        public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options) {
            // The transport options are ignored.
            this.Transport(source, destination);
        }

        /// <summary>
        /// transports the ticket from current internal position either in case of detected
        /// new ticket or by default the internal ticket from the printer to the destination
        /// position in front or to specified tray position on the front side
        /// </summary>
        /// <param name="source">ticket source position</param>
        /// <param name="destination">
        /// specifies the destination position of the ticket item on the front side of the printer
        /// </param>
        public void Transport(TicketPosition source, TicketPosition destination) {
            // The accepted pairs are Internal/Unknown to Unknown/Manual/FrontTray (eject), Manual
            // to Internal, and a tray to Internal. Manual to Internal uses FeedTicket, not
            // FeedTicketFromFront as Feed does. Every other pair raises MessageInvalidParameter.
            switch (source) {
            case TicketPosition.Unknown:
            case TicketPosition.Internal:
                switch (destination) {
                case TicketPosition.Unknown:
                case TicketPosition.Manual:
                case TicketPosition.FrontTray:
                    _theDevice.EjectTicket();
                    return;
                }
                break;
            case TicketPosition.Manual:
                switch (destination) {
                case TicketPosition.Internal:
                    _theDevice.FeedTicket(GetCox70TxFeedPosition(source));
                    return;
                }
                break;
            case TicketPosition.Tray1:
            case TicketPosition.Tray2:
            case TicketPosition.Tray3:
                Cox70Tx.FeedPosition feedPosition = GetCox70TxFeedPosition(source);
                switch (destination) {
                case TicketPosition.Internal:
                    _theDevice.FeedTicket(feedPosition);
                    return;
                }
                break;
            }
            throw new DeviceException(DeviceErrorCode.MessageInvalidParameter, string.Format(CultureInfo.InvariantCulture, "Transport ticket: invalid source ({0}) or destination ({1})", source, destination));
        }

        /// <summary>
        /// checks whether a ticket has been detected in a specified position in the ticket 
        /// transportation path
        /// </summary>
        /// <param name="position">position specifier to check</param>
        /// <returns> true - position is occupied by a ticket item, false - position is empty</returns>
        public bool IsTicketInPosition(TicketPosition position) {
            var ticketFound = false;

            // Only Internal is queried on the device. Every other position returns false without
            // any device access.
            if (position == TicketPosition.Internal) {
                ticketFound = _theDevice.IsTicketInserted();
            }
            return ticketFound;
        }

        /// <summary>
        /// checks whether a ticket has been detected in a specified position in the ticket
        /// transportation path
        /// </summary>
        /// <param name="position">position specifier to check</param>
        /// <param name="suppressException">suppress exception if true</param>
        /// <returns> true - position is occupied by a ticket item, false - position is empty</returns>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException) {
            var ticketFound = false;

            try {
                ticketFound = IsTicketInPosition(position);
            } catch (DeviceException) {
                if (!suppressException) {
                    throw;
                }
            }
            return ticketFound;
        }

        /// <summary>
        /// checks whether a ticket has been detected in a specified position in the ticket
        /// transportation path
        /// </summary>
        /// <param name="positionList">list of position specifier to check</param>
        /// <param name="suppressException">suppress exception if true</param>
        /// <returns>true - position is occupied by a ticket item, false - position is empty</returns>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException) {
            var ticketFound = false;

            // Stops at the first occupied position. An empty list returns false, and only
            // DeviceException is suppressed.
            foreach (var position in positionList) {
                ticketFound = IsTicketInPosition(position, suppressException);
                if (ticketFound) {
                    break;
                }
            }
            return ticketFound;
        }

        /// <summary>
        /// supported ticket positions
        /// </summary>
        public TicketPosition[] SupportedTicketPositions {
            get {
                return _supportedTicketPositions;
            }
        }
        #endregion
        #endregion

        #region [Ticket Production (CARDS-228)]
        private Cox70TxProductionContext _productionContext;
        private Synchronizer _productionContextSynchronizer = new Synchronizer();

        private void AssignNewProductionContext(Cox70TxProductionContext productionContext) {
            lock (_productionContextSynchronizer) {
                _productionContext = productionContext;
            }
        }

        private void ClearProductionContext() {
            lock (_productionContextSynchronizer) {
                _productionContext = null;
            }
        }

        /// <summary>
        /// determines if a production is running or not
        /// </summary>
        /// <returns>true - running, false - not running</returns>
        public bool InProductionMode() {
            var prodMode = false;

            lock (_productionContextSynchronizer) {
                prodMode = _productionContext != null;
            }
            return prodMode;
        }

        /// <summary>
        /// initializes a new ticket production, this allows the device to collect all necessary information for the ticket
        /// a production involves, e.g. data carrier writing, ticket printing, ticket transport and ticket eject.
        /// this function blocks till the ticket production is completely defined.
        /// </summary>
        /// <param name="prodParamsList">list of parameters to use for the ticket production</param>
        public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList) {
            if (prodParamsList == null) {
                throw new ArgumentNullException("prodParamsList", "production params must not be a null reference!");
            }

            // Only one production may be defined at a time. ProduceNow or FinalizeTicketProduction
            // clears it.
            if (_productionContext != null) {
                throw new InvalidOperationException("a ticket production is still running!");
            }
            
            Diagnostics.Trace.Write("Cox70TxDeviceSO.InitializeTicketProduction() entered", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");

            var context = new Cox70TxProductionContext();

            // Intensities start from the configured percents. Parameters are applied in order, so
            // a later parameter of the same type overrides an earlier one.
            context.PrintIntensity = MyActiveConfig.PrintIntensityPercent;
            context.EraseIntensity = MyActiveConfig.EraseIntensityPercent;

            foreach (var value in prodParamsList) {
                var productionParams = value as ProductionParams;
                if (productionParams != null) {
                    context.Eject = productionParams.Eject;
                }

                // feed/erase params - pre erase

                var eraseParams = value as TicketEraseParams;
                if (eraseParams != null) {
                    // die fehlende option wird kuenstlich erzeugt, indem man die standardwerte aus der config benutzt
                    var eraseMode = this.MyActiveConfig.EraseMode;
                    if (eraseParams.EraseMode != null) {
                        eraseMode = eraseParams.EraseMode.Value;
                    }

                    // Only a fast erase sets flags here. Other erase modes contribute at most
                    // their intensity.
                    if (eraseMode == TicketEraseMode.Fast) {
                        context.EraseBeforePrint = true;
                        context.Metamorphosis = true;
                    }

                    if (eraseParams.EraseIntensity != null) {
                        context.EraseIntensity = eraseParams.EraseIntensity.Value;
                    }
                }

                var feedParams = value as TicketFeedParams;
                if (feedParams != null) {
                    if ((feedParams.FeedOptions & FeedOptions.PrepareNextCard) != 0) {
                        context.MultiTicketFeeding = true;
                    }

                    // An Internal feed leaves FeedPositon null. ProduceNowImpl then feeds nothing
                    // and prints only if a ticket is already at the print position.
                    if (feedParams.FeedPosition != TicketPosition.Internal) {
                        context.ManualFeeding = feedParams.FeedPosition == TicketPosition.Manual;
                        context.FeedPositon = GetCox70TxFeedPosition(feedParams.FeedPosition);
                    }
                }

                var printParams = value as TicketPrintParams;
                if (printParams != null) {
                    // clear print buffer flag is kept within the production context
                    // raster data are already available prior to production stage, thererfore the raster data
                    // can not be cleared
                    context.ClearPrintBuffer = (printParams.PrintAction & TicketPrintAction.ClearPrintBuffer) != 0;

                    // shall we update the print intensity
                    if (printParams.PrintIntensity != null) {
                        context.PrintIntensity = printParams.PrintIntensity.Value;
                    }
                }

                var dcWriteParams = value as DataCarrierWriteParams;
                if (dcWriteParams != null) {
                    if (dcWriteParams.Verify != null) {
                        context.VerifyBarcode = dcWriteParams.Verify.Value;
                    }
                }
            }

            // Manual feeding disables multi-ticket feeding, whatever the parameter order.
            if (context.ManualFeeding) {
                context.MultiTicketFeeding = false;
            }

            // context ready to process
            this.AssignNewProductionContext(context);
        }

        /// <summary>
        /// kick-starts the ticket production
        /// </summary>
        public void ProduceNow() {
            Diagnostics.Trace.Write("Cox70TxDeviceSO.ProduceNow() entered", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");

            lock (_productionContextSynchronizer) {
                if (_productionContext != null) {
                    // The raw device values are saved, and the context percentages are converted
                    // once, here.
                    var oldEraseStrobeTime = this._theDevice.EraseIntensity;
                    var oldPrintStrobeTime = this._theDevice.PrintIntensity;
                    try {
                        var eraseIntensity = GetCox70TxEraseIntensity(_productionContext.EraseIntensity);
                        this._theDevice.AdjustEraseStrobeTime(eraseIntensity);
                        this._theDevice.AdjustMetamorphosisEraseStrobeTime(eraseIntensity);

                        var printIntensity = GetCox70TxPrintIntensity(_productionContext.PrintIntensity);
                        this._theDevice.AdjustPrintStrobeTime(printIntensity);
                        this._theDevice.AdjustMetamorphosisPrintStrobeTime(printIntensity);

                        this.ProduceNowImpl(_productionContext);
                    } finally {
                        // reset production context = transport is allowed after this function
                        _productionContext = null;

                        // restore old erase/print intensity values
                        this._theDevice.AdjustEraseStrobeTime(oldEraseStrobeTime);
                        this._theDevice.AdjustMetamorphosisEraseStrobeTime(oldEraseStrobeTime);
                        this._theDevice.AdjustPrintStrobeTime(oldPrintStrobeTime);
                        this._theDevice.AdjustMetamorphosisPrintStrobeTime(oldPrintStrobeTime);
                    }
                }
            }
        }

        private void ProduceNowImpl(Cox70TxProductionContext productionContext) {
            var verifyBarcode = productionContext.VerifyBarcode;
            // Eject in the production parameters turns printing off.
            var print = !productionContext.Eject;

            //-> check if a ticket is in printer
            if (_theDevice.IsTicketInPrintPosition()) {
                //  -> print
                _theDevice.PrintBWBuffer(productionContext.BarcodeData, productionContext.MultiTicketFeeding, productionContext.EraseBeforePrint, productionContext.Metamorphosis, verifyBarcode, print);
            } else {
                // check if wireless antenna has any transponder
                // avoids going to print position
                if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
                    // With a carrier at the external antenna, nothing is fed or printed, and the
                    // caller still clears the context.
                    return;
                }

                //  -> move ticket to print position and print
                if (productionContext.FeedPositon != null) {
                    var fp = productionContext.FeedPositon.Value;

                    if (fp == Cox70Tx.FeedPosition.Manual || fp == default(Cox70Tx.FeedPosition) || fp == Cox70Tx.FeedPosition.Tray1 || fp == Cox70Tx.FeedPosition.Tray2 || fp == Cox70Tx.FeedPosition.Tray3) {
                        _theDevice.FeedTicket(fp);
                        _theDevice.PrintBWBuffer(productionContext.BarcodeData, productionContext.MultiTicketFeeding, productionContext.EraseBeforePrint, productionContext.Metamorphosis, verifyBarcode, print);
                    }
                }
            }
        }

        /// <summary>
        /// finalizes a previously initiated ticket production (if any)
        /// </summary>
        public void FinalizeTicketProduction() {
            Diagnostics.Trace.Write("Cox70TxDeviceSO.FinalizeTicketProduction() entered", Diagnostics.TraceLevel.Verbose, "Cox70Tx", "CDL");

            // Only the context is dropped. No device setting is touched.
            this.ClearProductionContext();
        }
        #endregion
        
        #region [Cleaning/BLL-4 Lizenz-Verwaltung (CARDS-294)]

        #region [Cleaning (CARDS-294 #2.81)]
        /// <summary>
        /// gets the percentual warmup state of the printers thermo head
        /// </summary>
        public int WarmUpState {
            get {
                // Integer division by 10, so 995 gives 99.
                var preHeatState = _theDevice.GetPreheatState();
                return preHeatState / 10;
            }
        }

        /// <summary>
        /// determines whether head warmup is enabled
        /// </summary>
        /// <returns>true - enabled, false - disabled</returns>
        public bool IsWarmUpEnabled() {
            return _theDevice.IsPreheatingEnabled();
        }

        /// <summary>
        /// enables/disables head warmup
        /// </summary>
        /// <param name="enable">true - enable warmup, false - disable warmup</param>
        public void SetWarmUpEnabled(bool enable) {
            _theDevice.EnablePrinterWarmUp(enable);
        }

        /// <summary>
        /// starts thermo head cleaning cycle
        /// </summary>
        public void StartCleaningCycle() {
            _theDevice.StartThermoHeadCleaningCycle(6);
        }
        #endregion

        #region [Permission Tables (CARDS-294 #1.48, CARDS-263 #1.35)]
        /// <summary>
        /// clear internal permission table (permit all mode)
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        public void ClearPermissionTable() {
            _theDevice.Bll4Device.ClearPermissionTable();
        }

        /// <summary>
        /// sets the current permission table
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        /// <param name="table">a permission table</param>
        public void SetPermissionTable(Bll4PermissionTable table) {
            // Clears the table before setting it. ApplyPermissionTable sets it without clearing.
            _theDevice.Bll4Device.ClearPermissionTable();
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// applies the current permission table (useful during run-time)
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        /// <param name="table">a permission table</param>
        public void ApplyPermissionTable(Bll4PermissionTable table) {
            _theDevice.Bll4Device.SetPermissionTable(table);
        }
        #endregion

        #region [ChipIds (CARDS-294 #1.48/#1.49, CARDS-263 #1.42)]
        /// <summary>
        /// clears chip id collection
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        public void ClearChipIds() {
            _theDevice.Bll4Device.ClearChipIds();
        }

        /// <summary>
        /// sets (and makes active) a chip id collection
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        /// <param name="chipIds">array of supported chip ids</param>
        public void SetChipIds(params int[] chipIds) {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// activates a chip id collection (applies given chipids)
        /// this method is now obsoleted, use DeviceConfig instead
        /// </summary>
        /// <param name="chipIds">array of supported chip ids</param>
        public void ApplyChipIds(params int[] chipIds) {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }
        #endregion

        #endregion

        #region [Download of BLL4 config template]
        /// <summary>
        /// downloads current configuration items from BLL4 device configuration table
        /// this method is obsolete use DeviceConfig instead
        /// </summary>
        /// <returns>list of config record items</returns>
        public List<Bll4ConfigRecord> GetConfigRecords() {
            return new List<Bll4ConfigRecord>();
        }

        /// <summary>
        /// uploads a new BLL4 device configuration table
        /// this method is obsolete use DeviceConfig instead
        /// </summary>
        /// <param name="configRecords">list of config record items</param>
        public void SetConfigRecords(List<Bll4ConfigRecord> configRecords) {
            Bll4.SetConfigRecordsToBll4Device(_theDevice.Bll4Device, configRecords);
        }

        /// <summary>
        /// clears BLL4 device configuration table
        /// this method is obsolete use DeviceConfig instead
        /// </summary>
        public void ClearConfigRecords() {
            _theDevice.Bll4Device.ClearConfigRecords();
        }
        #endregion

        #region [DataCarrier support (CARDS-299)]

        #region [low level functionality]

        public uint GetId() {
            return _bll4DataCarrierAccess.GetId();
        }

        public byte[] SendIsoCommand(byte[] isoCommand) {
            return _bll4DataCarrierAccess.SendIsoCommand(isoCommand);
        }

        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna) {
            return _bll4DataCarrierAccess.ReadTransactionCounter(antenna);
        }

        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options) {
            return _bll4DataCarrierAccess.ReadOnlineId(antenna, options);
        }

        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options) {
            return _bll4DataCarrierAccess.ReadCardData(antenna, options);
        }

        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas) {
            return _bll4DataCarrierAccess.ReadCardData(cardDatas);
        }

        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit) {
            return _bll4DataCarrierAccess.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry) {
            return _bll4DataCarrierAccess.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData) {
            _bll4DataCarrierAccess.WriteFreeSpaceLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData) {
            return _bll4DataCarrierAccess.CreateFreeSpaceLayer(directory, directoryFlags, expirationDate, layerData);
        }

        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber) {
            _bll4DataCarrierAccess.DeleteFreeSpaceLayer(directory, layerNumber);
        }

        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna) {
            return _bll4DataCarrierAccess.ReadDirectory(antenna);
        }

        public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber) {
            return _bll4DataCarrierAccess.ReadLayer(directory, layerNumber);
        }

        public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags) {
            _bll4DataCarrierAccess.WriteTorvoZoLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags) {
            return _bll4DataCarrierAccess.CreateTorvoZoLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }
        public void DeleteLayer(Bll4.Directory directory, int layerNumber) {
            _bll4DataCarrierAccess.DeleteTorvoZoLayer(directory, layerNumber);
        }
        #endregion

        #endregion
    }
}
