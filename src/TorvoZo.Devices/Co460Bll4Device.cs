using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Threading;
using TorvoZo.Common;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Derived class for BLL4 devices.
    /// Use <see cref="DeviceAccess"></see> static methods for <see cref="Bll4BaseDevice"></see> access.
    /// </summary>
    public class Co460Bll4Device : Bll4BaseDevice
    {
        private ApplicationVersionInfo _applVersionInfo = null;

        #region Construction and Destruction

        /// <summary>
        /// Constructs a new device instance.
        /// </summary>
        protected Co460Bll4Device()
        {
        }

        /// <summary>
        /// Constructs a new instance of the device with the specific <paramref name="msgComm"/>.
        /// </summary>
        /// <param name="msgComm">The communication object for message send and receive.</param>
        /// <param name="synchronizer">Synchronizes device access.</param>
        public Co460Bll4Device(IBll4MessageCommunication msgComm, object synchronizer)
            : base(msgComm, synchronizer)
        {
        }

        #endregion

        /// <summary>
        /// Creates the firmware file prefix from the version infos.
        /// </summary>
        /// <param name="extVersionInfo">The version info.</param>
        /// <returns>The file prefix.</returns>
        public override string CreateFirmwareFilePrefix(ExtendedVersionInfo extVersionInfo)
        {
            if (extVersionInfo == null)
            {
                // The ArgumentNullException here names "versionInfo", not the parameter's actual
                // name.
                throw new ArgumentNullException("versionInfo");
            }

            // An unrecognized device type yields an empty prefix. An empty prefix passes every
            // StartsWith test in FindExactFirmwareUpdate. A null DeviceType throws
            // NullReferenceException.
            string prefix = String.Empty;

            if (extVersionInfo.DeviceType.Equals("SD605", StringComparison.OrdinalIgnoreCase))
            {
                prefix = "KM";
            }
            else if (extVersionInfo.DeviceType.Equals("SD705", StringComparison.OrdinalIgnoreCase))
            {
                prefix = "KX";
            }
            else if (extVersionInfo.DeviceType.Equals("SD805", StringComparison.OrdinalIgnoreCase))
            {
                prefix = "KD";
            }

            return prefix;
        }

        /// <summary>
        /// Finds a exact matching update.
        /// </summary>
        /// <param name="fus">List with available updates.</param>
        /// <param name="filePrefix">Look for this prefix in the filename.</param>
        /// <param name="fileExtension">Look for this extension in the filename.</param>
        /// <param name="version">Exact match for this version.</param>
        /// <returns>The matching update or null if not found.</returns>
        public override FirmwareUpdate FindExactFirmwareUpdate(Collection<FirmwareUpdate> fus, string filePrefix, string fileExtension, Version version)
        {
            FirmwareUpdate result = null;

            // Only entries with SubDeviceId 11 are considered. The first entry whose prefix,
            // extension (case-insensitive) and version all match wins. A null collection throws
            // NullReferenceException.
            foreach (FirmwareUpdate fu in fus)
            {
                if (fu.SubDeviceId != null && fu.SubDeviceId.HasValue)
                {
                    if (fu.SubDeviceId.Value == 11
                        && fu.FileNameOnly.StartsWith(filePrefix, StringComparison.OrdinalIgnoreCase)
                        && fu.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase)
                        && fu.FileVersion == version)
                    {
                        result = fu;
                        break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Creates the extended version info. VersionString from controller is:
        /// 10300401010000398OSBLA31051301PPBLLBLL4SD605KDDuoVKADVS1_0_8_3-1.010.85BLA31051301PG20            US2.77.20062017046
        /// </summary>
        /// <returns><see cref="ApplicationVersionInfo"/></returns>
        [SuppressMessage("Microsoft.Naming", "CA1720:AvoidTypeNamesInParameters", MessageId = "0#")]
        internal ApplicationVersionInfo CreateExtendedVersionInfo(string bll4VersionString, string bll4SerialNumber)
        {
            if (String.IsNullOrEmpty(bll4VersionString))
            {
                throw new ArgumentNullException("bll4VersionString");
            }

            ApplicationVersionInfo extVersionInfoBll = new ApplicationVersionInfo();
            extVersionInfoBll.DeviceType = "unknown";
            extVersionInfoBll.BootKernel = false;

            // The string must be at least 22 characters, because index 21 is read below. A shorter
            // string throws ArgumentOutOfRangeException. These codes must stay in step with
            // CreateTypeInformation and CreateFirmwareFilePrefix.
            string deviceTypeCode = bll4VersionString.Substring(11, 3);

            string type = String.Empty;
            if (deviceTypeCode == "VKM")
            {
                type = "SD605";
            }
            else if (deviceTypeCode == "VKX")
            {
                type = "SD705";
            }
            else if (deviceTypeCode == "VKD")
            {
                type = "SD805";
            }

            // For an unrecognized code, this overwrites "unknown" with an empty string.
            extVersionInfoBll.DeviceType = type;
            extVersionInfoBll.BoardId = type;

            extVersionInfoBll.SerialNumber = bll4SerialNumber;

            // Fixed two-digit fields: Release is at characters 1–2, Update at 4–5, Revision at
            // 7–8. For example, "03" parses to 3. A non-digit field throws FormatException.
            extVersionInfoBll.Release = byte.Parse(bll4VersionString.Substring(1, 2), CultureInfo.InvariantCulture);
            extVersionInfoBll.Update = byte.Parse(bll4VersionString.Substring(4, 2), CultureInfo.InvariantCulture);
            extVersionInfoBll.Revision = byte.Parse(bll4VersionString.Substring(7, 2), CultureInfo.InvariantCulture);
            // The hardware version is not read separately; it mirrors Release.
            extVersionInfoBll.HwVersion = extVersionInfoBll.Release;

            // Only "O" at index 21 means no boot kernel. Any other character sets BootKernel to
            // true.
            extVersionInfoBll.BootKernel = (bll4VersionString.Substring(21, 1) == "O") ? false : true;
            extVersionInfoBll.VersionString = bll4VersionString;

            if (bll4VersionString.Length > 34)
            {
                // The year is read from characters 25–28, the month from 30–31 and the day from
                // 33–34. An invalid date throws ArgumentOutOfRangeException.
                extVersionInfoBll.VersionDate = new DateTime(
                    Int32.Parse(bll4VersionString.Substring(25, 4), CultureInfo.InvariantCulture),
                    Int32.Parse(bll4VersionString.Substring(30, 2), CultureInfo.InvariantCulture),
                    Int32.Parse(bll4VersionString.Substring(33, 2), CultureInfo.InvariantCulture));
            }

            return extVersionInfoBll;
        }


        /// <summary>
        /// Call this method to let device know which version info to apply.
        /// Used, when the device was created on automatic type detection.
        /// </summary>
        /// <param name="applVersionInfo">The version info.</param>
        public void ApplyApplicationVersionInfo(ApplicationVersionInfo applVersionInfo)
        {
            if (applVersionInfo == null)
            {
                throw new ArgumentNullException("applVersionInfo");
            }
            _applVersionInfo = applVersionInfo;
        }

        /// <summary>
        /// Gets the application version info.
        /// Is null value if not applied by the ApplyApplicationVersionInfo();
        /// </summary>
        public override ApplicationVersionInfo ApplicationVersionInfo
        {
            // This stays null until ApplyApplicationVersionInfo is called, and is null again after
            // ResetApplicationVersionInfo.
            get { return _applVersionInfo; }
        }


        /// <summary>
        /// Resets the application version info.
        /// </summary>
        public void ResetApplicationVersionInfo()
        {
            _applVersionInfo = null;
        }


        /// <summary>
        /// Decomposes type name from <paramref name="bll4VersionString"/>.
        /// </summary>
        /// <param name="bll4VersionString">The version string of the device.</param>
        /// <returns>The device type information.</returns>
        internal override DeviceTypeInformation CreateTypeInformation(string bll4VersionString)
        {
            string deviceTypeCode = bll4VersionString.Substring(11, 3);

            if (deviceTypeCode == "VKM")
            {
                return new DeviceTypeInformation("SD605", "BLL4", "KDDuo");
            }
            else if (deviceTypeCode == "VKX")
            {
                return new DeviceTypeInformation("SD705", "BLL4", "KDDuo");
            }
            else if (deviceTypeCode == "VKD")
            {
                return new DeviceTypeInformation("SD805", "BLL4", "KDDuo");
            }

            // An unrecognized code does not throw; it yields a default type information.
            return new DeviceTypeInformation(); // an unknown type
        }

        /// <summary>
        /// Indicates wether or not a data carrier is present on the current device position.
        /// </summary>
        /// <returns>True if a data carrier is present; otherwise false.</returns>
        public override bool IsDataCarrierPresent(Bll4.ReadUnit readUnit)
        {
            bool dataCarrierPresent = false;
            try
            {
                // A successful directory read counts as presence. A ReadError counts as absence.
                // Every other Bll4 error, and any other exception, propagates.
                ReadDirectories(readUnit, Bll4.ReadFlags.None);
                dataCarrierPresent = true;
            }
            catch (Bll4DeviceException bex)
            {
                if (bex.Bll4ErrorCode != Bll4ErrorCode.ReadError)
                {
                    throw;
                }
            }
            return dataCarrierPresent;
        }

        /// <summary>
        /// Provisorical public method to update BoardKontroller firmware.
        /// Make sure that application is idle when do so.
        /// </summary>
        /// <returns>True if success; otherwise false.</returns>
        public bool UpdateFirmware(string fileName)
        {
            if (String.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }

            if (!File.Exists(fileName))
            {
                throw new FileNotFoundException("firmware file not found", fileName);
            }

            // An invalid hex file is also reported as FileNotFoundException.
            if (!HexFile.FileIsValid(fileName, 128))
            {
                throw new FileNotFoundException("firmware file not found", fileName);
            }

            Trace.Write("Co460Bll4Device.UpdateFirmware() entered", TraceLevel.Verbose, "BLL4", "CDL");

            try
            {
                try
                {
                    // A failure to enter boot mode is only traced. The download still proceeds.
                    EnterBoot();
                }
                catch (Exception ex)
                {
                    string msg = "Co460Bll4Device.EnterBoot() failed: " + ex.Message;
                    Trace.Write(msg, TraceLevel.Error, "BLL4", "CDL");
                    Thread.Sleep(100);
                }

                OnFirmwareUpdateChanged(new FirmwareUpdateChangedEventArgs(FirmwareUpdateState.Active, 0));

                // Three attemts to update:
                for (int countAttempts = 3; countAttempts > 0; countAttempts--)
                {
                    bool success = true;

                    // Load boot data lines as chars into byte array and send them to device.
                    try
                    {
                        using (StreamReader reader = new StreamReader(fileName))
                        {
                            Int32 progress = 0;
                            string line;
                            Thread.Sleep(5);
                            while ((line = reader.ReadLine()) != null)
                            {
                                // Lines of eight characters or fewer are skipped and never sent.
                                if (line.Length > 8)
                                {
                                    LoadBootData(line);
                                    // Progress follows the stream's byte position, which advances
                                    // by whole reader buffers, so it jumps in steps. For example,
                                    // 4096 of 40000 bytes gives 10.24, which rounds to 10. Decimal
                                    // rounding is to even, so 12.5 becomes 12.
                                    Int32 newProgress = Convert.ToInt32(Math.Round(((Convert.ToDecimal(reader.BaseStream.Position) / Convert.ToDecimal(reader.BaseStream.Length)) * 100), 0));
                                    if (newProgress != progress)
                                    {
                                        progress = newProgress;
                                        // The event fires only when the percentage changes.
                                        // Reaching 100 reports Inactive.
                                        FirmwareUpdateState state = (progress == 100 ? FirmwareUpdateState.Inactive : FirmwareUpdateState.Active);
                                        OnFirmwareUpdateChanged(new FirmwareUpdateChangedEventArgs(state, newProgress));
                                    }
                                }
                            }
                        }
                    }
                    catch
                    {
                        success = false;
                        if (countAttempts <= 1)
                        {
                            throw;
                        }
                    }
                    if (success)
                    {
                        break;
                    }
                } // for
            }
            catch (Exception ex)
            {
                // On failure, listeners get Inactive at 0 %, and the cause is wrapped as
                // FirmwareDownloadFailed.
                OnFirmwareUpdateChanged(new FirmwareUpdateChangedEventArgs(FirmwareUpdateState.Inactive, 0));

                string msg = "Co460Bll4Device.UpdateFirmware() - Error during download: " + ex.Message;
                Trace.WriteException(msg, ex, "Co460", "CDL");
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
            }
            finally
            {
                // pause is needed, the hardware needs time:
                Thread.Sleep(15000);
            }

            Trace.Write("Co460Bll4Device.UpdateFirmware() finished - Firmware update OK!", TraceLevel.Verbose, "BLL4", "CDL");
            Trace.Write("Firmware update OK!", TraceLevel.Info, "BLL4", "CDL");
            Trace.Write(VersionString, TraceLevel.Info, "BLL4", "CDL");

            return true;
        }

        #region privates
        private void EnterBoot()
        {
            Trace.Write("Co460Bll4Device.EnterBoot() entered", TraceLevel.Verbose, "BLL4", "CDL");
            byte[] cmdMessage = new byte[2];
            cmdMessage[0] = 97;
            cmdMessage[1] = 4;

            // The lock is held through the 2-second wait, so no other command reaches the device
            // while it switches. The response is not checked.
            lock (Synchronizer)
            {
                MsgCommunication.SendMessage(cmdMessage, cmdMessage.Length, 3500);  // incl. timeout
                Thread.Sleep(2000);
            }

            Trace.Write("Co460Bll4Device.EnterBoot() finished", TraceLevel.Verbose, "BLL4", "CDL");
        }


        /// <summary>
        /// Sends one line of boot data to the device.
        /// </summary>
        /// <param name="data">The line of the firmware file.</param>
        private void LoadBootData(string data)
        {
            if (String.IsNullOrEmpty(data))
            {
                throw new ArgumentNullException("data");
            }

            // Layout: one leading command byte, the line's characters, then CR, LF, EOT. For
            // example, an 11-character line gives a 15-byte message.
            byte[] cmdMessage = new byte[data.Length + 4];

            cmdMessage[0] = 31;
            for (int i = 0; i < data.Length; i++)
            {
                // A character above 255 throws OverflowException.
                cmdMessage[i + 1] = Convert.ToByte(data[i]);
            }
            cmdMessage[data.Length + 1] = 0x0d; // CR
            cmdMessage[data.Length + 2] = 0x0a; // LF
            cmdMessage[data.Length + 3] = 0x04; // EOT

            // Some attemts to send:
            lock (Synchronizer)
            {
                // The lock spans all three attempts, so retries are never interleaved with other
                // commands. Only DeviceException is retried; other exceptions propagate at once.
                for (int countAttempts = 3; countAttempts > 0; countAttempts--)
                {
                    try
                    {
                        byte[] response = MsgCommunication.SendMessage(cmdMessage, cmdMessage.Length, 3500);  // incl. timeout
                        CheckRawResponse(response);
                        return;
                    }
                    catch (DeviceException)
                    {
                        if (countAttempts == 1)
                        {
                            throw;
                        }
                    }
                }
            } // lock
        }


        private void CheckRawResponse(byte[] response)
        {
            // check echo:
            if (response == null || response.Length == 0)
            {
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            }

            // Regular response:
            if (response.Length == 1 && response[0] == 81)
            {
                return;
            }

            // Answer when boot is entered:
            if (response.Length == 6 && response[1] == 79 && response[2] == 75
                && response[3] == 0x0d && response[4] == 0x0a)
            {
                return;
            }

            throw new DeviceException(DeviceErrorCode.MessageError, "no OK from BLL subdevice");
        }

        #endregion

        #region public events

        /// <summary>
        /// Raised when firmware update state or percentage value chages.
        /// This event is provisorical... used for serial communication.
        /// </summary>
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        /// <summary>
        /// Raises the FirmwareUpdateChanged event.
        /// </summary>
        /// <param name="args">Holds event arguments.</param>
        protected virtual void OnFirmwareUpdateChanged(FirmwareUpdateChangedEventArgs args)
        {
            EventsHelper.Fire(FirmwareUpdateChanged, this, args);
        }
        #endregion
    }
}
