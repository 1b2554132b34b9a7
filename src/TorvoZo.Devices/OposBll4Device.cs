using System;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Inherited device class for OPOS/Unicore devices.
    /// </summary>
    public class OposBll4Device : Bll4BaseDevice
    {
        private ApplicationVersionInfo _applVersionInfo;

        #region Construction

        /// <summary>
        /// Hide
        /// </summary>
        private OposBll4Device()
            : base()
        {

        }

        /// <summary>
        /// Initializes a new instance of the <see cref="OposBll4Device"/> class.
        /// </summary>
        /// <param name="msgComm"></param>
        /// <param name="synchronizer"></param>
        public OposBll4Device(IBll4MessageCommunication msgComm, object synchronizer)
            : base(msgComm, synchronizer)
        {
        }

        #endregion

        #region Firmware information/update

        /// <summary>
        /// Creates the firmware file prefix.
        /// </summary>
        /// <remarks>Only "DS_FW" (which is for FARGO boards is true for the OPOS board too</remarks>
        /// <param name="extVersionInfo">The extended version info.</param>
        /// <returns></returns>
        public override string CreateFirmwareFilePrefix(ExtendedVersionInfo extVersionInfo)
        {
            // device type -> prefix
            //                               SD605 -> KM
            //                               SD705 -> KX
            //                               SD805 -> KD

            if (extVersionInfo == null)
            {
                throw new ArgumentNullException("versionInfo");
            }


            string prefix = string.Empty;

            // Must stay in step with the device types produced in CreateExtendedVersionInfo. Any
            // other type returns an empty prefix.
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
        /// Finds an exact firmware update.
        /// </summary>
        /// <param name="fus">The fus.</param>
        /// <param name="filePrefix">The file prefix.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="version">The version.</param>
        /// <remarks>Only "DS_FW" (which is for FARGO boards is true for the OPOS board too</remarks>
        /// <returns>the exact  firmware update</returns>
        public override FirmwareUpdate FindExactFirmwareUpdate(Collection<FirmwareUpdate> fus, string filePrefix, string fileExtension, Version version)
        {
            FirmwareUpdate searchedFU = null;

            foreach (FirmwareUpdate fu in fus)
            {
                if (fu.SubDeviceId != null)
                {
                    // Only entries with sub-device id 0x1F are considered, and the first full
                    // match wins. Returns null if nothing matches.
                    if (fu.SubDeviceId.Value == 0x1F)
                    {
                        // Version equality compares every component, so 1.2.3 does not equal
                        // 1.2.3.0.
                        if (fu.FileNameOnly.StartsWith(filePrefix, StringComparison.OrdinalIgnoreCase)
                            && fu.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase)
                            && (fu.FileVersion == version))
                        {
                            searchedFU = fu;
                            break;
                        }
                    }
                }
            }

            return searchedFU;
        }

        /// <summary>
        /// Creates the extended version information.
        /// </summary>
        /// <param name="bll4VersionString">The BLL4 firmware version string.</param>
        /// <param name="bll4SerialNumber">The BLL4 serial number string.</param>
        /// <returns></returns>
        [SuppressMessage("Microsoft.Naming", "CA1720:AvoidTypeNamesInParameters", MessageId = "0#")]
        internal ApplicationVersionInfo CreateExtendedVersionInfo(string bll4VersionString, string bll4SerialNumber)
        {
            if (string.IsNullOrEmpty(bll4VersionString))
            {
                throw new ArgumentNullException("bll4VersionString");
            }

            ApplicationVersionInfo extVersionInfo = new ApplicationVersionInfo();

            #region FW version string
            // Readers BLL467v01501ZC08LAST0KX4212790c - device type (SD605, SD705, SD805 )

            extVersionInfo.DeviceType = "unknown";

            extVersionInfo.BootKernel = false;

            // FW version string at offset 11 is 3 characters VKM, VKX or VKD
            string deviceTypeMark = bll4VersionString.Substring(11, 3);

            // An unknown mark leaves DeviceType empty, replacing the "unknown" set above.
            string deviceType = string.Empty;

            if (deviceTypeMark == "VKM")
            {
                deviceType = "SD605";
            }
            else if (deviceTypeMark == "VKX")
            {
                deviceType = "SD705";
            }
            else if (deviceTypeMark == "VKD")
            {
                deviceType = "SD805";
            }
            extVersionInfo.DeviceType = deviceType;
            extVersionInfo.BoardId = deviceType; // is the same for OPOS board


            // Release $VERSION_MAJOR-$VERSION_MINOR+$VERSION_BUILD
            extVersionInfo.SerialNumber = bll4SerialNumber;

            // Release, Update and Revision are the two-digit fields at characters 1-2, 4-5 and
            // 7-8. For example "01" parses to 1. Non-digit characters make byte.Parse throw.
            extVersionInfo.Release = byte.Parse(bll4VersionString.Substring(1, 2), CultureInfo.InvariantCulture);
            extVersionInfo.Update = byte.Parse(bll4VersionString.Substring(4, 2), CultureInfo.InvariantCulture);
            extVersionInfo.Revision = byte.Parse(bll4VersionString.Substring(7, 2), CultureInfo.InvariantCulture);

            // HW version for SD reader does not exist (for sake of compatibility use Release)
            extVersionInfo.HwVersion = extVersionInfo.Release;


            // Any character other than 'O' at offset 21 marks a boot kernel.
            extVersionInfo.BootKernel = bll4VersionString.Substring(21, 1) != "O";

            extVersionInfo.VersionString = bll4VersionString;

            // When present, the date is laid out as yyyy?MM?dd at characters 25-34, with the
            // separators at 29 and 32 skipped.
            if (bll4VersionString.Length > 34)
            {
                extVersionInfo.VersionDate = new DateTime(
                                    int.Parse(bll4VersionString.Substring(25, 4), CultureInfo.InvariantCulture),
                                    int.Parse(bll4VersionString.Substring(30, 2), CultureInfo.InvariantCulture),
                                    int.Parse(bll4VersionString.Substring(33, 2), CultureInfo.InvariantCulture));
            }
            #endregion

            return extVersionInfo;
        }

        /// <summary>
        /// Applies version information and serial number on upper layer.
        /// </summary>
        /// <param name="applVersionInfo">The application version info.</param>
        public void ApplyVersionInformation(ApplicationVersionInfo applVersionInfo)
        {
            if (applVersionInfo == null)
            {
                throw new ArgumentNullException("applVersionInfo");
            }

            // The stored object is returned by ApplicationVersionInfo and stays null until this is
            // called or after ResetApplicationVersionInfo.
            _applVersionInfo = applVersionInfo;
        }

        /// <summary>
        /// Gets the application version information
        /// </summary>
        /// <value>The application version information.</value>
        public override ApplicationVersionInfo ApplicationVersionInfo
        {
            get
            {
                return _applVersionInfo;
            }
        }

        /// <summary>
        /// Resets the application version information.
        /// </summary>
        public void ResetApplicationVersionInfo()
        {
            _applVersionInfo = null;
        }

        /// <summary>
        /// Creates the type information.
        /// </summary>
        /// <param name="bll4VersionString">The BLL4 firmware version string.</param>
        /// <returns></returns>
        internal override DeviceTypeInformation CreateTypeInformation(string bll4VersionString)
        {
            // S461v01200ZC30LASTFL2MA1953550607Kx
            // FW version string at offset 11 is 3 characters VKM, VKX or VKD
            string deviceTypeMark = bll4VersionString.Substring(11, 3);

            // Same offset-11 mapping as CreateExtendedVersionInfo, so the two must change
            // together. An unknown mark yields a default DeviceTypeInformation.
            if (deviceTypeMark == "VKM")
            {
                return new DeviceTypeInformation("SD605", "BLL4", "KDDuo");
            }
            else if (deviceTypeMark == "VKX")
            {
                return new DeviceTypeInformation("SD705", "BLL4", "KDDuo");
            }
            else if (deviceTypeMark == "VKD")
            {
                return new DeviceTypeInformation("SD805", "BLL4", "KDDuo");
            }

            return new DeviceTypeInformation();
        }

        /// <summary>
        /// Checks if the OPOS reader returns an error.
        /// </summary>
        /// <param name="response">The response.</param>
        /// <summary>An OPOS error reply starts with 'F' (0x46) followed by the error code.</summary>
        private static bool IsErrorMessage(byte[] response)
        {
            return response.Length >= 2 && response[0] == 0x46;
        }

        public override void CheckResponse(byte[] response)
        {
            // An empty reply is reported as no response, not parsed.
            if (response.Length == 0)
            {
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            }

            if (IsErrorMessage(response))
            {
                // Byte 1 of an error message carries the OPOS error code.
                OposErrorCode errorCode = (OposErrorCode)response[1];

                switch (errorCode)
                {
                    // PrintingNoError is accepted as success, like NoError.
                    case OposErrorCode.NoError:
                    case OposErrorCode.PrintingNoError:
                        {
                            break;
                        }
                    default:
                        {
                            throw new OposDeviceException(errorCode);
                        }
                }
            }
        }

        /// <summary>
        /// Checks if a DataCarrier is present (inserted) in a reader).
        /// </summary>
        /// <param name="readUnit">The read unit.</param>
        /// <returns>
        /// Flags if a DataCarrier is inserted or not.
        /// </returns>
        public override bool IsDataCarrierPresent(Bll4.ReadUnit readUnit)
        {
            bool ret = false;

            try
            {
                PhysicalCardDataCollection serNrList = this.Read(readUnit, Bll4.ReadFlags.SerialNumberOnly);

                ret = serNrList.Count > 0;
            }
            catch (OposDeviceException op)
            {
                // A ReadError means no card answered and yields false; any other OPOS error is
                // passed on.
                if (op.OposErrorCode != OposErrorCode.ReadError)
                {
                    throw;
                }
            }

            return ret;
        }

        /// <summary>
        /// Deletes a layer in directory and re-reads device.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <param name="layerNumber">The layer number.</param>
        /// <exception cref="OposDeviceException">Failed on delete layer.</exception>
        public override void DeleteLayer(Bll4.Directory directory, int layerNumber)
        {
            try
            {
                base.DeleteLayer(directory, layerNumber);
            }
            catch (OposDeviceException odex)
            {
                // A WriteError is only rethrown if the re-read directory still lists the layer. If
                // the layer is gone, the delete counts as successful and the error is swallowed.
                // Other errors propagate unchanged.
                if (odex.OposErrorCode == OposErrorCode.WriteError)
                {
                    // BLL4 Bug
                    Bll4.ReadUnit readUnit = directory.ReadUnit;

                    // The directory is re-read from the same read unit, so this sends another
                    // command to the device.
                    Bll4.Directory afterDirectory = this.ReadDirectory(readUnit, Bll4.ReadFlags.None);

                    foreach (Bll4.DirectoryEntry entry in afterDirectory.DirectoryEntries)
                    {
                        if (entry.LayerNumber == layerNumber)
                        {
                            // delete failed really!
                            throw;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads from OPOS device's memory.
        /// </summary>
        /// <param name="address">The address.</param>
        /// <param name="size">The size.</param>
        /// <returns>the data from device memory</returns>
        public byte[] ReadFromDeviceMemory(int address, int size)
        {
            byte[] memoryData = new byte[0];

            // read the Fargo memory
            byte[] addrArray = BitConverter.GetBytes((short)address);

            // Command frame is 0x6C, address high byte, address low byte, size. Only the low 16
            // bits of the address are sent, and size is truncated to one byte. On a little-endian
            // host, address 0x1234 with size 16 gives 6C 12 34 10.
            byte[] readMemCommandArray = new byte[] { 0x6C, addrArray[1], addrArray[0], (byte)size };


            byte[] memReadAnswer;
            // Holding the shared synchronizer keeps this request and its reply from interleaving
            // with other commands on the same channel.
            lock (this.Synchronizer)
            {
                memReadAnswer = this.MsgCommunication.SendMessage(readMemCommandArray, readMemCommandArray.Length, 3333);

                // CheckResponse runs first so an empty or error reply throws before any index is
                // read below.
                this.CheckResponse(memReadAnswer);

                if (memReadAnswer[0] != 0x6C)
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (memReadAnswer.Length < 2)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }
                // The reply echoes the byte count in byte 1, so a size above 255 can never match
                // here.
                if (memReadAnswer[1] != size)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }
                if (memReadAnswer.Length < size + 2)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                // Reply layout is 0x6C, count, then the data; the data starts at offset 2.
                memoryData = new byte[size];

                Array.Copy(memReadAnswer, 2, memoryData, 0, size);
            }

            return memoryData;
        }

        #endregion
    }
}
