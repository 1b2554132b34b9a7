using System;
using System.Globalization;
using System.IO;
using TorvoZo.DataCarriers;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using TorvoZo.Common.Time;
using System.Drawing;
using System.Drawing.Imaging;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Diagnostics;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Text;

namespace TorvoZo.Devices
{
    /// <summary>
    /// A helper class for device drivers.
    /// </summary>
    public sealed class DeviceHelper
    {
        #region Public Static Methods

        /// <summary>
        ///Extract parameters of type T.
        ///  Note: this function does not raise an exception if no params are found.
        /// </summary>
        /// <typeparam name="T">ProductionParams specialization of a driver.</typeparam>
        /// <param name="paramsList">The driver parameters.</param>
        /// <returns>Return parameters of tpye T or null.</returns>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "params")]
        [SuppressMessage("Microsoft.Design", "CA1004:GenericMethodsShouldProvideTypeParameter")]
        public static T ExtractParams<T>(ProductionParamsBase[] paramsList) where T : ProductionParamsBase
        {
            T tmp = null;
            if (paramsList != null)
            {
                foreach (var p in paramsList)
                {
                    tmp = p as T;
                    if (tmp != null) break;
                }
            }
            return tmp;
        }

        /// <summary>
        /// Sorts the com ports in ascending order.
        /// </summary>
        /// <param name="comPort1">The com port1.</param>
        /// <param name="comPort2">The com port2.</param>
        /// <returns>Return 1,0 or -1.</returns>
        public static int ComPortNameSorter(string comPort1, string comPort2)
        {
            string val1 = comPort1;
            string val2 = comPort2;
            try
            {
                if (comPort1.IndexOf("COM") == 0)
                {
                    val1 = comPort1.Substring(3);
                }
                if (comPort2.IndexOf("COM") == 0)
                {
                    val2 = comPort2.Substring(3);
                }
                int number1 = 0;
                if (!int.TryParse(val1, out number1))
                {
                    return comPort1.CompareTo(comPort2);
                }
                int number2 = 0;
                if (!int.TryParse(val2, out number2))
                {
                    return comPort1.CompareTo(comPort2);
                }
                return (number1.CompareTo(number2));
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Compares 2 byte arrays.
        /// </summary>
        /// <param name="data1">The first array.</param>
        /// <param name="data2">The second array.</param>
        /// <returns>Is the data equal?</returns>
        [Obsolete("use method 'ByteArraysAreEqual()' instead!")]
        public static bool ByteArrayAreEqual(byte[] data1, byte[] data2)
        {
            return ByteArraysAreEqual(data1, data2);
        }

        /// <summary>
        /// Compares 2 byte arrays.
        /// </summary>
        /// <param name="data1">The first array.</param>
        /// <param name="data2">The second array.</param>
        /// <returns>Is the data equal?</returns>
        public static bool ByteArraysAreEqual(byte[] data1, byte[] data2)
        {
            if (data1.Length != data2.Length)
            {
                return false;
            }
            for (int i = 0; i < data1.Length; i++)
            {
                if (data1[i] != data2[i])
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Calculate the ascii identification with using RC4 encryption key.
        /// </summary>
        /// <param name="magneticData">Complete magnetic data of a ticket.</param>
        /// <returns>Crypted identification.</returns>
        public static string CreateMagneticIdentification(byte[] magneticData)
        {
            byte[] valueBytes = new byte[magneticData.Length];
            Array.Copy(magneticData, valueBytes, magneticData.Length);
            RC4 enc = new RC4();
            enc.Init(System.Text.Encoding.ASCII.GetBytes("<MAGNETIC_ENCRYPTION_KEY>"));
            enc.Crypt(ref valueBytes, 0, valueBytes.Length);
            valueBytes = ExpandToAscii(valueBytes);
            string hash = System.Text.Encoding.ASCII.GetString(valueBytes);
            return hash;
        }

        /// <summary>
        /// Expand each byte of the byte array to an ascii representation. 
        /// The out array will be twice as long as the input string. 
        /// For each byte there are 2 chars in the final ascii table! 
        /// 
        ///Example:
        ///SecureID 421365832 will be expanded to:52494951515351585150555356505153
        /// Because for each byte there is one lower and one upper char!
        /// </summary>
        /// <param name="data">Data to expand.</param>
        /// <returns>Expanded array.</returns>
        public static byte[] ExpandToAscii(byte[] data)
        {
            int i;
            int a;
            var result = new byte[data.Length * 2];
            for (i = 0; i < data.Length; i++)
            {
                a = i * 2;
                result[a] = (byte)((data[i] >> 4) + 0x30);
                result[a] = (byte)(result[a] > 0x39 ? (result[a] + 7) : result[a]);
                a++;
                result[a] = (byte)((data[i] & 0xf) + 0x30);
                result[a] = (byte)(result[a] > 0x39 ? (result[a] + 7) : result[a]);
            }
            return result;
        }

        /// <summary>
        /// Attach the read params to a given data carrier result.
        /// </summary>
        /// <param name="result">The data carrier read result.</param>
        /// <param name="readParams">The data carrier read params.</param>
        public static void AttachReadingContextToDataCarrier(DataCarrierReadResult result, DataCarrierReadParams readParams)
        {
            if (result == null)
            {
                throw new ArgumentNullException("result");
            }
            if (result.DataCarrier != null)
            {
                result.DataCarrier.UserData = readParams;
            }
        }

        /// <summary>
        /// Attach the read params to a given data carrier.
        /// </summary>
        /// <param name="dc">The data carrier .</param>
        /// <param name="readParams">The data carrier read params.</param>
        public static void AttachReadingContextToDataCarrier(DataCarriers.DataCarrier dc, DataCarrierReadParams readParams)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc");
            }
            dc.UserData = readParams;
        }

        /// <summary>
        /// Gets the attached reading context from data carrier.
        /// </summary>
        /// <param name="dc">The data carrier.</param>
        /// <returns>The data carrier read params or null.</returns>
        public static DataCarrierReadParams ExtractReadingContextFromDataCarrier(DataCarriers.DataCarrier dc)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc");
            }
            DataCarrierReadParams data = null;
            if (dc.UserData != null)
            {
                data = dc.UserData as DataCarrierReadParams;
            }
            return data;
        }

        /// <summary>
        /// Create the data carrier read params.
        /// </summary>
        /// <param name="dc">The data carrier.</param>
        /// <returns>The carrier read params.</returns>
        public static DataCarrierReadParams CreateDataCarrierReadParams(DataCarriers.DataCarrier dc)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc");
            }
            var par = new DataCarrierReadParams();
            par.ReadPositions = new DataCarrierReadWritePosition[] { dc.ReadPosition };
            if (dc.UserData != null && dc.UserData is DataCarrierReadParams)
            {
                var tempPar = (DataCarrierReadParams)dc.UserData;
                par.Technology = tempPar.Technology;
                par.ReadOption = tempPar.ReadOption;
                par.SecureReadOptions = tempPar.SecureReadOptions;
            }
            return par;
        }

        /// <summary>
        /// Determines if the specified element is in the array.
        /// </summary>
        /// <typeparam name="T">Type of the array and element.</typeparam>
        /// <param name="array">The array.</param>
        /// <param name="element">The element.</param>
        /// <returns>Indicates whether the specified element is in array.</returns>
        public static bool ArrayContainsElement<T>(T[] array, T element)
        {
            bool contains = false;
            foreach (T tmp in array)
            {
                if (tmp.Equals(element))
                {
                    contains = true;
                    break;
                }
            }
            return contains;
        }

        /// <summary>
        /// Calculates the I2 of 5 barcode width.
        /// </summary>
        /// <param name="barcode">The bar code.</param>
        /// <returns>The width of the code in DU.</returns>
        public static float CalculateI2Of5BarcodeWidth(string barcode)
        {
            if (string.IsNullOrEmpty(barcode))
            {
                throw new ArgumentNullException("barcode");
            }
            float narrowStyle = 0.254f;
            float widthFactor = 7 / 3.0f;
            return DataCarrierHelper.CalculateI2Of5BarcodeWidth(barcode.Length, narrowStyle, widthFactor);
        }

        /// <summary>
        /// Creates an unsigned 64 bit value from 2 32 bit values
        /// </summary>
        /// <param name="lowVal">The low (32 bit) value.</param>
        /// <param name="highVal">The high (32 bit) value.</param>
        /// <returns>64 bit unsigned value.</returns>
        [SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "ulong")]
        public static ulong MakeULong(uint lowVal, uint highVal)
        {
            return (ulong)lowVal | ((ulong)highVal << 32);
        }

        /// <summary>
        /// Get the firmware version from a given firmware file name.
        /// </summary>
        /// <param name="fullFileName">Complete file name which contains firmware version. e.g. 'P80B01R08D201201161035.hex', prefix 'P80B' and cDll extension '.hex'</param>
        /// <param name="prefix">The file prefix.</param>
        /// <param name="extension">The file extension.</param>
        /// <returns>Firmware version.</returns>
        public static Version GetVersionFromFirmwareFileName(string fullFileName, string prefix, string extension)
        {
            if (string.IsNullOrEmpty(fullFileName))
            {
                throw new ArgumentNullException("fullFileName");
            }
            if (prefix == null)
            {
                throw new ArgumentNullException("prefix");
            }
            if (string.IsNullOrEmpty(extension))
            {
                throw new ArgumentNullException("extension");
            }
            Version version = null;
            if (extension.Equals(".p70", StringComparison.OrdinalIgnoreCase))
            {
                string fileName = Path.GetFileName(fullFileName);
                int fileLength = fileName.Length - 6 - extension.Length;
                if (fileLength < 6)
                {
                    return null;
                }
                int offset = 6;
                string strMajor = fileName.Substring(offset, 2);
                string strMinor = fileName.Substring(offset + 2, 2);
                string strBuild = fileName.Substring(offset + 4, 2);
                int major, minor, build;
                if (!int.TryParse(strMajor, NumberStyles.None, CultureInfo.InvariantCulture, out major) || !int.TryParse(strMinor, NumberStyles.None, CultureInfo.InvariantCulture, out minor) || !int.TryParse(strBuild, NumberStyles.None, CultureInfo.InvariantCulture, out build))
                {
                    return null;
                }
                version = new Version(major, minor, build);
            }
            else
            {
                string fileName = Path.GetFileName(fullFileName);
                int fileLength = fileName.Length - prefix.Length - extension.Length;
                if (fileLength < 6)
                {
                    return null;
                }
                if (!prefix.Equals(fileName.Substring(0, prefix.Length), StringComparison.OrdinalIgnoreCase))
                {
                    return null;
                }
                if (!extension.Equals(Path.GetExtension(fileName), StringComparison.OrdinalIgnoreCase))
                {
                    return null;
                }

                int offset = prefix.Length;
                string strMajor = fileName.Substring(offset, 2);
                string strMinor = fileName.Substring(offset + 2, 2);
                string strBuild = fileName.Substring(offset + 4, 2);
                int major, minor, build;
                if (!int.TryParse(strMajor, NumberStyles.None, CultureInfo.InvariantCulture, out major) || !int.TryParse(strMinor, NumberStyles.None, CultureInfo.InvariantCulture, out minor) || !int.TryParse(strBuild, NumberStyles.None, CultureInfo.InvariantCulture, out build))
                {
                    return null;
                }
                version = new Version(major, minor, build);
            }
            return version;
        }

        /// <summary>
        /// Creates the complete device serial number.
        /// </summary>
        /// <param name="serialNumberInfoList">The device serial number info list.</param>
        /// <returns>The complete device serial number string.</returns>
        public static string CreateCompleteDeviceSerialNumber(IList<SerialNumberInfo> serialNumberInfoList)
        {
            if (serialNumberInfoList == null)
            {
                throw new ArgumentNullException("serialNumberInfoList");
            }
            string result = "0000";
            if (serialNumberInfoList.Count == 1)
            {
                result = serialNumberInfoList[0].SerialNumber;
            }
            else
            {
                var sb = new StringBuilder();
                foreach (var serial in serialNumberInfoList)
                {
                    sb.Append(serial.ComponentCategory);
                    sb.Append("-");
                    sb.Append(serial.SerialNumber);
                    sb.Append(" ");
                }
                result = sb.ToString().Trim();
            }
            return result;
        }

        /// <summary>
        /// Creates the device version string.
        /// </summary>
        /// <param name="versionInfoList">The list of version infos.</param>
        /// <returns>The device version string.</returns>
        public static string CreateDeviceVersionString(IList<VersionInfo> versionInfoList)
        {
            if (versionInfoList == null)
            {
                throw new ArgumentNullException("versionInfoList");
            }
            string result = "(no version info)";
            if (versionInfoList.Count > 0)
            {
                bool showComponentCategory = false;
                string firstCategory = versionInfoList[0].ComponentCategory;
                for (int i = 1; i < versionInfoList.Count; i++)
                {
                    if (versionInfoList[i].ComponentCategory != firstCategory)
                    {
                        showComponentCategory = true;
                        break;
                    }
                }

                var sb = new StringBuilder();
                string lastCategory = string.Empty;
                foreach (var version in versionInfoList)
                {
                    if (showComponentCategory && version.ComponentCategory != lastCategory)
                    {
                        sb.Append("  ");
                        sb.Append(version.ComponentCategory);
                        sb.Append(": ");
                        lastCategory = version.ComponentCategory;
                    }
                    sb.Append(version.FirmwareCategory);
                    sb.Append(" ");
                    if (version.FirmwareCategory == "Script")
                    {
                        sb.Append(version.FirmwareFilePrefix);
                        sb.Append(" ");
                    }
                    sb.Append(version.FirmwareVersion);
                    sb.Append(" ");
                }
                result = sb.ToString();
                result = result.Trim();
            }
            return result;
        }

        /// <summary>
        /// Collect firmware update.
        /// </summary>
        /// <param name="deviceType">The device type, 'Ly01' for example.</param>
        /// <param name="filePrefix">The file prefix, 'ZHE0' for example.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="directoryName">The directory name.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="installedFirmwareVersion">The installed firmware version.</param>
        /// <returns>Found firmware updates.</returns>
        public static Collection<FirmwareUpdate> CollectFirmwareUpdate(string deviceType, string filePrefix, string fileExtension, string directoryName, SearchOption searchOption, Version installedFirmwareVersion)
        {
            return CollectFirmwareUpdateImpl(deviceType, null, filePrefix, "??????*", fileExtension, directoryName, searchOption, installedFirmwareVersion);
        }

        /// <summary>
        /// Collect firmware update.
        /// </summary>
        /// <param name="description">The description.</param>
        /// <param name="filePrefix">The file prefix, 'ZHE0' for example.</param>
        /// <param name="versionFilter">The version filter, '1-0-7' - isn't supported yet, '??????*' for example.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="directoryName">The directory name.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="installedFirmwareVersion">The installed firmware version.</param>
        /// <returns>Found firmware updates.</returns>
        public static Collection<FirmwareUpdate> CollectFirmwareUpdate(string description, string filePrefix, string versionFilter, string fileExtension, string directoryName, SearchOption searchOption, Version installedFirmwareVersion)
        {
            return CollectFirmwareUpdateImpl(description, null, filePrefix, versionFilter, fileExtension, directoryName, searchOption, installedFirmwareVersion);
        }

        /// <summary>
        /// Collect firmware update.
        /// </summary>
        /// <param name="subDeviceType">Type of the sub device.</param>
        /// <param name="subDeviceId">The sub device id.</param>
        /// <param name="filePrefix">The file prefix, 'ZHE0' for example.</param>
        /// <param name="versionFilter">The version filter, '1-0-7' for example.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="directoryName">The directory name.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="installedFirmwareVersion">The installed firmware version.</param>
        /// <returns>Found firmware updates.</returns>
        /// <seealso cref="DeviceHelper.CollectFirmwareUpdate(string,string,string,string,System.IO.SearchOption,System.Version)"/>
        public static Collection<FirmwareUpdate> CollectFirmwareUpdate(string subDeviceType, int subDeviceId, string filePrefix, string versionFilter, string fileExtension, string directoryName, SearchOption searchOption, Version installedFirmwareVersion)
        {
            return CollectFirmwareUpdateImpl(subDeviceType, subDeviceId, filePrefix, versionFilter, fileExtension, directoryName, searchOption, installedFirmwareVersion);
        }

        /// <summary>
        /// Collect firmware update.
        /// </summary>
        /// <param name="subDeviceType">Type of the sub device.</param>
        /// <param name="subDeviceId">The sub device id.</param>
        /// <param name="filePrefix">The file prefix.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="directoryName">The directory name.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="installedFirmwareVersion">The installed firmware version.</param>
        /// <returns>Found firmware updates.</returns>
        /// <seealso cref="DeviceHelper.CollectFirmwareUpdate(string,int,string,string,string,System.IO.SearchOption,System.Version)"/>
        /// <see cref="DeviceHelper.CollectFirmwareUpdate(string,string,string,string,System.IO.SearchOption,System.Version)"/>
        public static Collection<FirmwareUpdate> CollectFirmwareUpdate(string subDeviceType, int subDeviceId, string filePrefix, string fileExtension, string directoryName, SearchOption searchOption, Version installedFirmwareVersion)
        {
            return CollectFirmwareUpdateImpl(subDeviceType, subDeviceId, filePrefix, "??????*", fileExtension, directoryName, searchOption, installedFirmwareVersion);
        }

        /// <summary>
        /// Collect firmware update.
        /// </summary>
        /// <param name="description">The description/deviceType.</param>
        /// <param name="subDeviceId">The sub device id.</param>
        /// <param name="filePrefix">The file prefix.</param>
        /// <param name="versionFilter">The version filter, '1-0-7' for example.</param>
        /// <param name="fileExtension">The file extension.</param>
        /// <param name="directoryName">The directory name.</param>
        /// <param name="searchOption">The search option.</param>
        /// <param name="deviceFirmwareVersion">The installed firmware version.</param>
        /// <returns>Found firmware updates.</returns>
        private static Collection<FirmwareUpdate> CollectFirmwareUpdateImpl(string description, int? subDeviceId, string filePrefix, string versionFilter, string fileExtension, string directoryName, SearchOption searchOption, Version deviceFirmwareVersion)
        {
            if (string.IsNullOrEmpty(description))
            {
                throw new ArgumentNullException("deviceType");
            }
            if (filePrefix == null)
            {
                throw new ArgumentNullException("filePrefix");
            }
            if (versionFilter == null)
            {
                throw new ArgumentNullException("versionFilter");
            }
            if (string.IsNullOrEmpty(fileExtension))
            {
                throw new ArgumentNullException("fileExtension");
            }
            if (string.IsNullOrEmpty(directoryName))
            {
                throw new ArgumentNullException("directoryName");
            }
            var fileUpdates = new Collection<FirmwareUpdate>();
            string searchPattern = filePrefix + versionFilter + fileExtension;
            string[] files = Directory.GetFiles(directoryName, searchPattern, searchOption);
            Array.Sort(files);
            foreach (string file in files)
            {
                Version version = GetVersionFromFirmwareFileName(file, filePrefix, fileExtension);
                if (version != null)
                {
                    var item = new FirmwareUpdate(description, subDeviceId, deviceFirmwareVersion, file, version);
                    fileUpdates.Add(item);
                }
            }
            return fileUpdates;
        }

        /// <summary>
        /// Filter the firmware updates.
        /// </summary>
        /// <param name="allFirmwareUpdates">All firmware updates.</param>
        /// <returns>Filtered firmware updates.</returns>
        /// <seealso cref="DeviceHelper.FilterFirmwareUpdates(Collection[TorvoZo.Devices.FirmwareUpdate],bool)"/>
        public static Collection<FirmwareUpdate> FilterFirmwareUpdates(Collection<FirmwareUpdate> allFirmwareUpdates)
        {
            return FilterFirmwareUpdates(allFirmwareUpdates, false);
        }

        /// <summary>
        /// Filter the firmware updates.
        /// </summary>
        /// <param name="allFirmwareUpdates">All firmware updates.</param>
        /// <param name="useDirectoryVersion">Indicates if the version given by txt file, e.g. '061.txt' (version 0.6.1), 0xCA01 (version 0.9.0) or 0x0015 (version 4.2.0) should be used or not.</param>
        /// <returns>Filtered firmware updates.</returns>
        public static Collection<FirmwareUpdate> FilterFirmwareUpdates(Collection<FirmwareUpdate> allFirmwareUpdates, bool useDirectoryVersion)
        {
            var result = new Collection<FirmwareUpdate>();
            FirmwareUpdate lastUpdate = null;
            foreach (FirmwareUpdate current in allFirmwareUpdates)
            {
                // filter files if 
                // 1) useDirectoryVersion: is set then use always update with highest module version
                // 2) (!useDirectoryVersion) then use update only if version of txt file (in folder) is newer than installed version
                if (!useDirectoryVersion && current.FileVersion > current.InstalledFirmwareVersion)
                {
                    if (lastUpdate == null || current.FileVersion > lastUpdate.FileVersion)
                    {
                        lastUpdate = current;
                    }
                }
                else if (useDirectoryVersion)
                {
                    if (lastUpdate == null || current.FileVersion > lastUpdate.FileVersion)
                    {
                        lastUpdate = current;
                    }
                }
            }
            if (lastUpdate != null && lastUpdate.FileVersion != lastUpdate.InstalledFirmwareVersion)
            {
                result.Add(lastUpdate);
            }
            return result;
        }

        /// <summary>
        /// Extracts the highest firmware update.
        /// </summary>
        /// <param name="allFirmwareUpdates">All firmware updates.</param>
        /// <returns>The highest firmware update.</returns>
        public static FirmwareUpdate ExtractHighestFirmwareUpdate(Collection<FirmwareUpdate> allFirmwareUpdates)
        {
            if (allFirmwareUpdates == null)
            {
                throw new ArgumentNullException("allFirmwareUpdates");
            }
            FirmwareUpdate fwUpdate = null;
            Version maxFirmwareVersion = new Version(0, 0, 0);
            foreach (var item in allFirmwareUpdates)
            {
                if (item.FileVersion > maxFirmwareVersion)
                {
                    maxFirmwareVersion = item.FileVersion;
                    fwUpdate = item;
                }
            }
            return fwUpdate;
        }

        /// <summary>
        /// Test if a bit is set.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="bitNumber">The bit you want to test (zero-based)</param>
        /// <returns>Return true if the bit is set otherwise false.</returns>
        public static bool TestBit(long value, int bitNumber)
        {
            if (bitNumber > 63)
            {
                throw new ArgumentOutOfRangeException("bitNumber", "bit number exceeds the range of the value");
            }
            return (value & (1L << bitNumber)) != 0;
        }

        /// <summary>
        /// Test if a bit is set.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="bitNumber">The bit you want to test (zero-based)</param>
        /// <returns>Return true if the bit is set otherwise false.</returns>
        public static bool TestBit(short value, int bitNumber)
        {
            if (bitNumber > 31)
            {
                throw new ArgumentOutOfRangeException("bitNumber", "bit number exceeds the range of the value");
            }
            return (value & (1 << bitNumber)) != 0;
        }

        /// <summary>
        /// Tests if is bit is set.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="bitNumber">The bit you want to test (zero-based)</param>
        /// <returns>Return true if the bit is set otherwise false.</returns>
        public static bool TestBit(byte value, int bitNumber)
        {
            if (bitNumber > 7)
            {
                throw new ArgumentOutOfRangeException("bitNumber", "bit number exceeds the range of the value");
            }
            return (value & (1 << bitNumber)) != 0;
        }

        /// <summary>
        /// Set a bit in a byte.
        /// </summary>
        /// <param name="value">The byte.</param>
        /// <param name="bitNumber">The bit to set.</param>
        [SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference", MessageId = "0#")]
        public static void SetBit(ref byte value, int bitNumber)
        {
            if (bitNumber > 7)
            {
                throw new ArgumentException("Position out of range", "bitNumber");
            }
            bool bitIsSet = TestBit(value, bitNumber);
            if (!bitIsSet)
            {
                value = (byte)(value ^ (byte)(1 << bitNumber));
            }
        }

        /// <summary>
        /// Calculates the check sum.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <param name="start">The start index.</param>
        /// <param name="length">The buffer data length to use for checksum calculation.</param>
        /// <returns>The checksum.</returns>
        public static byte CalculateChecksum(byte[] buffer, int start, int length)
        {
            int val = 0;
            for (int i = 0; i < length; i++)
            {
                val += (int)buffer[start + i];
            }
            byte checksum = (byte)(val % 0x00000100);
            checksum = (byte)(~checksum);
            return checksum;
        }

        /// <summary>
        /// Calculates the check sum.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <param name="start">The start index.</param>
        /// <param name="length">The buffer data length to use for checksum calculation.</param>
        /// <returns>The checksum.</returns>
        [SuppressMessage("Microsoft.Design", "CA1002:DoNotExposeGenericLists")]
        public static byte CalculateChecksum(List<byte> buffer, int start, int length)
        {
            int val = 0;
            for (int i = 0; i < length; i++)
            {
                val += (int)buffer[start + i];
            }
            byte checksum = (byte)(val % 0x00000100);
            checksum = (byte)(~checksum);
            return checksum;
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        public static void TraceData(byte[] message)
        {
            TraceData(message, 0, message.Length, 8, "CDL-Comm");
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        /// <param name="traceGroup">The trace group.</param>
        public static void TraceData(byte[] message, string traceGroup)
        {
            TraceData(message, 0, message.Length, 8, traceGroup);
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        /// <param name="size">The size of the data to trace.</param>
        public static void TraceData(byte[] message, int size)
        {
            TraceData(message, 0, size, 8, "CDL-Comm");
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        /// <param name="size">The size of the data to trace.</param>
        /// <param name="traceGroup">The trace group.</param>
        public static void TraceData(byte[] message, int size, string traceGroup)
        {
            TraceData(message, 0, size, 8, traceGroup);
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        /// <param name="offset">Offset.</param>
        /// <param name="size">The size of the data to trace.</param>
        public static void TraceData(byte[] message, int offset, int size)
        {
            TraceData(message, offset, size, 8, "CDL-Comm");
        }

        /// <summary>
        /// Trace the data in hex.
        /// </summary>
        /// <param name="message">The data to trace.</param>
        /// <param name="offset">The offset in the 'message' array to start with.</param>
        /// <param name="size">The size of the data to trace.</param>
        /// <param name="maxTraceLines">The max trace lines.</param>
        /// <param name="group">The trace group.</param>
        public static void TraceData(byte[] message, int offset, int size, int maxTraceLines, string group)
        {
            int step = 32;
            var traceStr = new StringBuilder(256, 256);
            int maxLines = (size + step - 1) / step;
            int i = 0;
            int count = 0;
            int skipLines = maxTraceLines / 2;
            while (i < size)
            {
                traceStr.Length = 0; // clear without reallocation!
                traceStr.Append(string.Format(CultureInfo.InvariantCulture, "\t{0,4:X4}H ({1,5:d}):", offset + i, offset + i));
                int j = 0;
                while (j < step)
                {
                    if (i + j < size)
                    {
                        traceStr.Append(string.Format(CultureInfo.InvariantCulture, " {0,02:X2}", message[offset + i + j]));
                    }
                    else
                    {
                        traceStr.Append("   ");
                    }
                    if ((++j % 8) == 0)
                    {
                        traceStr.Append(" ");
                    }
                }
                traceStr.Append(" ");
                j = 0;
                while ((j < step) && (i + j) < size)
                {
                    byte val = message[offset + i + j];
                    traceStr.Append((char)((val >= 0x20) && (val < 0x80) ? val : (byte)'.'));
                    if ((++j % 8) == 0)
                    {
                        traceStr.Append(" ");
                    }
                }
                Trace.Write(traceStr.ToString(), TraceLevel.DEBUG, group, "CDL");
                count++;
                if (count > skipLines && (count + skipLines) < maxLines)
                {
                    // skip beginning and end
                    count = maxLines - skipLines;
                    i = (count - 1) * step; // ++ below
                    Trace.Write("...", TraceLevel.DEBUG, group, "CDL");
                }
                i += step;
            }
        }

        /// <summary>
        /// Traces the exception message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="exc">The exception.</param>
        /// <param name="group">The trace group.</param>
        /// <param name="category">The trace category.</param>
        public static void TraceException(string message, Exception exc, string group, string category)
        {
            if (exc == null)
            {
                throw new ArgumentNullException("exc");
            }
            string excStr = string.Format(CultureInfo.InvariantCulture, "{0}: {1} occurred: source: {2} msg: {3}", message, exc.GetType(), exc.Source, exc.Message);
            Trace.Write(excStr, TraceLevel.ERROR, group, category);
            string completeMessage = CreateErrorMessage(exc);
            Trace.Write(completeMessage, TraceLevel.ERROR, group, category);
        }

        /// <summary>
        /// Traces the device version info.
        /// </summary>
        /// <param name="device">The device.</param>
        /// <param name="level">The trace level.</param>
        /// <param name="group">The trace group.</param>
        /// <param name="assembly">The trace assembly.</param>
        public static void TraceDeviceVersionInfo(Bll4BaseDevice device, TraceLevel level, string group, string assembly)
        {
            var traceStr = new StringBuilder();
            traceStr.Append("BLL4-Device: ");
            traceStr.Append(device.BoardId);
            traceStr.Append(" / ");
            traceStr.Append(device.VersionString);
            traceStr.Append(" / ");
            traceStr.Append(CreateDeviceVersionString(device.VersionInfo));
            Trace.Write(traceStr.ToString(), level, group, assembly);
        }

        /// <summary>
        /// Traces the device version info.
        /// </summary>
        /// <param name="device">The device.</param>
        /// <param name="level">The trace level.</param>
        /// <param name="group">The trace group.</param>
        /// <param name="assembly">The trace assembly.</param>
        public static void TraceDeviceVersionInfo(BaseDevice device, TraceLevel level, string group, string assembly)
        {
            StringBuilder traceStr = new StringBuilder();
            traceStr.Append("Device: ");
            traceStr.Append(device.DeviceType);
            traceStr.Append(" / ");
            traceStr.Append(device.VersionString);
            traceStr.Append(" / ");
            traceStr.Append(CreateDeviceVersionString(device.VersionInfo));
            Trace.Write(traceStr.ToString(), level, group, assembly);
        }

        /// <summary>
        /// Creates a complete error message.
        /// </summary>
        /// <param name="exc">The exception.</param>
        /// <returns>The complete error message.</returns>
        /// <exception cref="ArgumentNullException"/>
        public static string CreateErrorMessage(Exception exc)
        {
            if (exc == null)
            {
                throw new ArgumentNullException("exc");
            }
            StringBuilder stringBuilder = new StringBuilder();
            stringBuilder.Append(exc.Message);

            while (exc.InnerException != null)
            {
                stringBuilder.Append(Environment.NewLine);
                stringBuilder.Append(exc.InnerException.Message);
                exc = exc.InnerException;
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Converts a hex array to string.
        /// </summary>
        /// <param name="buffer">The buffer to convert.</param>
        /// <returns>The hex string.</returns>
        public static string ConvertByteArrayToHexString(byte[] buffer)
        {
            return ConvertByteArrayToHexString(buffer, 0, buffer.Length);
        }

        /// <summary>
        /// Converts a hex array to string.
        /// </summary>
        /// <param name="buffer">The buffer to convert.</param>
        /// <param name="start">The start index.</param>
        /// <param name="length">The buffer data length to use.</param>
        /// <returns>The hex string.</returns>
        public static string ConvertByteArrayToHexString(byte[] buffer, int start, int length)
        {
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < length; i++)
            {
                sb.AppendFormat(CultureInfo.InvariantCulture, "{0,02:X2}", buffer[start + i]);
                if (i < (length - 1))
                {
                    sb.Append(" ");
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Converts a string a byte[] array.
        /// </summary>
        /// <param name="str">The string to convert.</param>
        /// <returns>The byte array.</returns>
        public static byte[] ConvertHexStringToByteArray(string str)
        {
            if (str == null)
            {
                throw new ArgumentNullException("str");
            }

            var buffer = new List<byte>();
            string strToSplit = str;
            strToSplit = strToSplit.Trim();
            var result = strToSplit.Split(new string[] { " " }, StringSplitOptions.RemoveEmptyEntries);
            foreach (var item in result)
            {
                buffer.Add(byte.Parse(item, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture));
            }
            return buffer.ToArray();
        }

        /// <summary>
        /// Byte array to printable display string.
        /// </summary>
        /// <param name="data">The data to convert.</param>
        /// <returns>The converted data as hex string.</returns>
        public static string ByteArrayToDisplayString(byte[] data)
        {
            return DataCarrierHelper.ByteArrayToDisplayString(data);
        }

        /// <summary>
        /// Restricts the value to range.
        /// </summary>
        /// <param name="val">The value.</param>
        /// <param name="minVal">The minimum value.</param>
        /// <param name="maxVal">The maximum value.</param>
        /// <returns>
        /// the value in the given range.
        /// </returns>
        public static int RestrictValueToRange(int val, int minVal, int maxVal)
        {
            if (val < minVal)
            {
                return minVal;
            }
            if (val > maxVal)
            {
                return maxVal;
            }
            return val;
        }

        /// <summary>
        ///Swap bytes in a byte[] array.
        /// </summary>
        /// <param name="data">Data to swap.</param>
        /// <param name="offset">Start index.</param>
        /// <param name="count">End index.</param>
        public static void SwapBytes(byte[] data, int offset, int count)
        {
            for (int i = offset, j = offset + count - 1; i < j; i++, j--)
            {
                byte temp = data[j];
                data[j] = data[i];
                data[i] = temp;
            }
        }

        /// <summary>
        /// Reverse byte order arround.
        /// </summary>
        /// <param name="data">Array to reverse.</param>
        /// <param name="start">Start index to reverse (inclusive)</param>
        /// <param name="count">Count of item to reverse.</param>
        /// <returns>The reversed array.</returns>
        public static byte[] ReverseByteOrder(byte[] data, int start, int count)
        {
            var result = new byte[count];
            int ending = start + count - 1;
            for (int i = 0; i < count; i++)
            {
                result[i] = data[ending--];
            }
            return result;
        }

        /// <summary>
        /// Resize the bitmap.
        /// </summary>
        /// <param name="bmp">The bitmap.</param>
        /// <param name="width">The width.</param>
        /// <param name="height">The height.</param>
        /// <param name="dpiX">The x resultion.</param>
        /// <param name="dpiY">The y resultion.</param>
        /// <returns>Resized image.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public static Bitmap ResizeImage(Bitmap bmp, int width, int height, float dpiX, float dpiY)
        {
            if (bmp == null)
            {
                throw new ArgumentNullException("bmp");
            }
            var result = new Bitmap(width, height, PixelFormat.Format24bppRgb);
            result.SetResolution(dpiX, dpiY);
            using (Graphics gfx = Graphics.FromImage(result))
            {
                gfx.Clear(Color.White);
                gfx.DrawImage(bmp, 0, 0, width, height);
            }
            return result;
        }

        /// <summary>
        /// Resize the bitmap.
        /// </summary>
        /// <param name="bmp">The bitmap.</param>
        /// <param name="newSize">The width and height.</param>
        /// <returns>Resized bitmap.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public static Bitmap ResizeImage(Bitmap bmp, Size newSize)
        {
            if (bmp == null)
            {
                throw new ArgumentNullException("bmp");
            }
            var result = new Bitmap(newSize.Width, newSize.Height, PixelFormat.Format24bppRgb);
            using (Graphics gfx = Graphics.FromImage(result))
            {
                gfx.Clear(Color.White);
                gfx.DrawImage(bmp, 0, 0, newSize.Width, newSize.Height);
            }
            return result;
        }

        /// <summary>
        /// Crops the bitmap.
        /// </summary>
        /// <param name="bmp">The bitmap.</param>
        /// <param name="newPoint">The new start point of the crop frame.</param>
        /// <param name="newSize">The new width and height.</param>
        /// <returns>A cropped bitmap.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public Bitmap CropImage(Bitmap bmp, Point newPoint, Size newSize)
        {
            Bitmap cropped = new Bitmap(newSize.Width, newSize.Height, PixelFormat.Format24bppRgb);
            using (Graphics gfx = Graphics.FromImage(cropped))
            {
                gfx.Clear(Color.White);
                gfx.DrawImage(bmp, 0, 0, new Rectangle(newPoint.X, newPoint.Y, newSize.Width, newSize.Height), GraphicsUnit.Pixel);
            }
            return cropped;
        }

        /// <summary>
        /// Rotates the image by 180 degree.
        /// </summary>
        /// <param name="image">The image to rotate.</param>
        /// <exception cref="ArgumentNullException"/>
        /// <remarks>
        /// Since BLL1 images are upside down this algorithm fits to BLL1 devices
        /// </remarks>
        public static void RotateImage(Image image)
        {
            if (image == null)
            {
                throw new ArgumentNullException("image");
            }
            image.RotateFlip(RotateFlipType.Rotate180FlipNone);
        }

        /// <summary>
        /// Dithers a bitmap for printing.
        /// </summary>
        /// <param name="bitmap">The bitmap to dither.</param>
        /// <exception cref="ArgumentNullException"/>
        public static void DitherBitmap(Bitmap bitmap)
        {
            if (bitmap == null)
            {
                throw new ArgumentNullException("bitmap");
            }
            Trace.Write("DeviceHelper.DitherBitmap()", TraceLevel.DEBUG, "CDL-Helper", "CDL");
            DateTime start = DateTime.Now;
            // only need to dither if we have a 24bpp image
            if (bitmap.PixelFormat != PixelFormat.Format1bppIndexed)
            {
                BitmapDither.FloydSteinbergDither(bitmap, 1);
            }
            Trace.Write("### DeviceHelper.DitherBitmap() takes " + TimeHelper.GetElapsedTime(start), TraceLevel.DEBUG, "CDL-Helper", "CDL");
        }

        /// <summary>
        /// Calculates the difference of 2 bitmaps.
        /// </summary>
        /// <remarks>
        ///     Formats of the bitmaps has to be qual!
        /// </remarks>
        /// <param name="bitmap1">The first bitmap.</param>
        /// <param name="bitmap2">The second bitmap.</param>
        /// <param name="rect">Define the rectangle which should be handled.</param>
        /// <returns>Array which contain differences on the defined rectangle.</returns>
        public static unsafe int[] CalculateDifferenceOfBitmaps(Bitmap bitmap1, Bitmap bitmap2, Rectangle rect)
        {
            DateTime start = DateTime.Now;

            if (rect.Height == 0)
            {
                throw new InvalidOperationException("Height of defined rectangle must be greater than null!");
            }

            int[] result = new int[rect.Height];

            BitmapData data1 = null;
            BitmapData data2 = null;

            try
            {
                // Lock bmp
                data1 = bitmap1.LockBits(new Rectangle(0, 0, bitmap1.Width, bitmap1.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);

                IntPtr ptr1 = data1.Scan0;
                int stride1 = data1.Stride;    // Absolute row bytes
                int shift1 = Image.GetPixelFormatSize(data1.PixelFormat) / 8;  // Relative column bytes

                PixelData* rowPtr1 = (PixelData*)ptr1.ToPointer();
                PixelData* pixelPtr1 = rowPtr1;


                // Lock bmp
                data2 = bitmap2.LockBits(new Rectangle(0, 0, bitmap2.Width, bitmap2.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);

                IntPtr ptr2 = data2.Scan0;
                int stride2 = data2.Stride;    // Absolute row bytes
                int shift2 = Image.GetPixelFormatSize(data2.PixelFormat) / 8;  // Relative column bytes

                PixelData* rowPtr2 = (PixelData*)ptr2.ToPointer();
                PixelData* pixelPtr2 = rowPtr2;
 
                for (int rowNumber = rect.Top; rowNumber < rect.Bottom; rowNumber++)
                {
                    for (int colNumber = rect.Left; colNumber < rect.Right; colNumber++)
                    {
                        pixelPtr1 = (PixelData*)(((long)rowPtr1) + stride1 * rowNumber + shift1 * colNumber);
                        pixelPtr2 = (PixelData*)(((long)rowPtr2) + stride2 * rowNumber + shift2 * colNumber);
                        if(*pixelPtr1 != *pixelPtr2)
                        {
                            result[rowNumber - rect.Top]++;
                        }
                    }
                }
            }
            finally
            {
                // Unlock bitmap
                if (data1 != null)
                {
                    bitmap1.UnlockBits(data1);
                }
                if (data2 != null)
                {
                    bitmap2.UnlockBits(data2);
                }
            }
            Trace.Write("### BaseDevice.CalculateDifference takes " + TimeHelper.GetElapsedTime(start).ToString(CultureInfo.InvariantCulture), TraceLevel.DEBUG, "CDL-Helper", "CDL");
            return result;
        }

        /// <summary>
        /// Checks if bitmaps are different or not.
        /// </summary>
        /// <remarks>
        ///     Formats of the bitmaps has to be qual!
        /// </remarks>
        /// <param name="bitmap1">The first bitmap.</param>
        /// <param name="bitmap2">The second bitmap.</param>
        /// <param name="rect">Define the rectangle which should be handled.</param>
        /// <returns>Array which contains '1' on trace lines with different data and '0' on trace lines where bitmaps are equal.</returns>
        public static unsafe int[] CheckLineDifferencesOfBitmaps(Bitmap bitmap1, Bitmap bitmap2, Rectangle rect)
        {
            if (rect.Height == 0)
            {
                throw new InvalidOperationException("Height of defined rectangle must be greater than null!");
            }

            int[] result = new int[rect.Height];
            
            DateTime start = DateTime.Now;

            BitmapData data1 = null;
            BitmapData data2 = null;

            try
            {
                // Lock bmp
                data1 = bitmap1.LockBits(new Rectangle(0, 0, bitmap1.Width, bitmap1.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppRgb);

                IntPtr ptr1 = data1.Scan0;
                int stride1 = data1.Stride;    // Absolute row bytes
                int shift1 = stride1 / (data1.Width);  // Relative column bytes

                PixelData* rowPtr1 = (PixelData*)ptr1.ToPointer();
                PixelData* pixelPtr1 = rowPtr1;

                // Lock bmp
                data2 = bitmap2.LockBits(new Rectangle(0, 0, bitmap2.Width, bitmap2.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppRgb);

                IntPtr ptr2 = data2.Scan0;
                int stride2 = data2.Stride;    // Absolute row bytes
                int shift2 = stride2 / (data2.Width);  // Relative column bytes

                PixelData* rowPtr2 = (PixelData*)ptr2.ToPointer();
                PixelData* pixelPtr2 = rowPtr2;

                for (int rowNumber = rect.Top; rowNumber < rect.Bottom; rowNumber++)
                {
                    for (int colNumber = rect.Left; colNumber < rect.Right; colNumber++)
                    {
                        pixelPtr1 = (PixelData*)(((long)rowPtr1) + stride1 * rowNumber + shift1 * colNumber);
                        pixelPtr2 = (PixelData*)(((long)rowPtr2) + stride2 * rowNumber + shift2 * colNumber);

                        if (*pixelPtr1 != *pixelPtr2)
                        {
                            result[rowNumber - rect.Top] = 1;
                            break;
                        }
                    }
                }
            }
            finally
            {
                // Unlock bitmap
                if (data1 != null)
                {
                    bitmap1.UnlockBits(data1);
                }
                if (data2 != null)
                {
                    bitmap2.UnlockBits(data2);
                }
            }
            Trace.Write("### BaseDevice.CalculateDifference takes " + TimeHelper.GetElapsedTime(start).ToString(CultureInfo.InvariantCulture), TraceLevel.DEBUG, "CDL-Helper", "CDL");
            return result;
        }

        #endregion Public Static Methods

        #region Internal Static Methods

        /// <summary>
        ///     Checks the device configuration.xml file for available config records.
        /// </summary>
        /// <param name="config">The device configuration.</param>
        /// <param name="bll4Device">The BLL4 device.</param>
        internal static void CheckAndUpdateConfigRecordCollection(DeviceConfig config, Bll4 bll4Device)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config");
            }
            if (bll4Device == null)
            {
                throw new ArgumentNullException("bll4Device");
            }

            Trace.Write("DeviceHelper.CheckAndUpdateConfigRecordCollection() entered", TraceLevel.DEBUG, "CDL-Helper", "CDL");

            if (config.ConfigRecordsUpdateOption == ConfigRecordsUpdateOption.None)
            {
                return;
            }
            bool updateFlag = (config.ConfigRecordsUpdateOption & ConfigRecordsUpdateOption.Update) != 0;
            bool clearFlag = (config.ConfigRecordsUpdateOption & ConfigRecordsUpdateOption.Clear) != 0;

            if (clearFlag)
            {
                bll4Device.ClearConfigRecords();
            }
            if (updateFlag && config.ConfigRecords.Count > 0)
            {
                Trace.Write("DeviceHelper.CheckAndUpdateConfigRecordCollection() - update the list of config records ...", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
                bll4Device.SetConfigRecords(config.ConfigRecords.ToArray());
                Trace.Write("DeviceHelper.CheckAndUpdateConfigRecordCollection() - update the list of config records successfully finished!", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
            }

            Trace.Write("DeviceHelper.CheckAndUpdateConfigRecordCollection() finished", TraceLevel.DEBUG, "CDL-Helper", "CDL");
        }

        /// <summary>
        /// Checks the device configuration.xml file for available chip ids.
        /// </summary>
        /// <param name="config">The device configuration.</param>
        /// <param name="bll4Device">The BLL4 device.</param>
        internal static void CheckAndUpdateChipIdCollection(DeviceConfig config, Bll4 bll4Device)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config");
            }
            if (bll4Device == null)
            {
                throw new ArgumentNullException("bll4Device");
            }
            Trace.Write("DeviceHelper.CheckAndUpdateChipIdCollection() entered", TraceLevel.DEBUG, "CDL-Helper", "CDL");

            if (config.ChipIdsUpdateOption == ChipIdsUpdateOption.None)
            {
                return;
            }
            bool updateFlag = (config.ChipIdsUpdateOption & ChipIdsUpdateOption.Update) != 0;
            bool clearFlag = (config.ChipIdsUpdateOption & ChipIdsUpdateOption.Clear) != 0;

            if (clearFlag)
            {
                bll4Device.ClearChipIds();
            }
            if (updateFlag && config.ChipIds.Count > 0)
            {
                Trace.Write("DeviceHelper.CheckAndUpdateChipIdCollection() - update the list of chip ids ...", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
                bll4Device.SpecifyChipIds(config.ChipIds);
                Trace.Write("DeviceHelper.CheckAndUpdateChipIdCollection() - update the list of chip ids successfully finished!", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
            }

            Trace.Write("DeviceHelper.CheckAndUpdateChipIdCollection() finished", TraceLevel.DEBUG, "CDL-Helper", "CDL");
        }

        /// <summary>
        /// Checks the device configuration.xml file for available permission table.
        /// </summary>
        /// <param name="config">The device config.</param>
        /// <param name="bll4Device">The BLL4 device.</param>
        /// <param name="deviceSerialNumber">The device serial number.</param>
        internal static void CheckAndUpdatePermissionTable(DeviceConfig config, Bll4 bll4Device, string deviceSerialNumber)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config");
            }
            if (bll4Device == null)
            {
                throw new ArgumentNullException("bll4Device");
            }
            Trace.Write("DeviceHelper.CheckAndUpdatePermissionTable() entered", TraceLevel.DEBUG, "CDL-Helper", "CDL");

            if (config.PermissionTableUpdateOption == PermissionTableUpdateOption.NoChange)
            {
                return;
            }
            bool updatePermissionTable = (config.PermissionTableUpdateOption & PermissionTableUpdateOption.Update) != 0;
            bool clearPermissionTable = (config.PermissionTableUpdateOption & PermissionTableUpdateOption.Clear) != 0;

            if (clearPermissionTable)
            {
                bll4Device.ClearPermissionTable();
            }
            if (updatePermissionTable)
            {
                Bll4PermissionTable pt = new Bll4PermissionTable();
                if (config.AccessSystemConfig == AccessSystemConfig.PermissionTable)
                {
                    pt = config.PermissionTable;
                }
                else
                {
                    pt = Bll4.CreatePermissionTable(config.AccessSystemConfig);
                }
                if (pt.GetEntries().Count > 0)
                {
                    Trace.Write("DeviceHelper.CheckAndUpdatePermissionTable() - update bll4 permission table ...", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
                    bll4Device.SetPermissionTable(pt, false);
                    Trace.Write("DeviceHelper.CheckAndUpdatePermissionTable() - update of bll4 permission table successfully finished!", TraceLevel.INFORMATION, "CDL-Helper", "CDL");
                }
            }

            Trace.Write("DeviceHelper.CheckAndUpdatePermissionTable() finished", TraceLevel.DEBUG, "CDL-Helper", "CDL");
        }

        /// <summary>
        /// Creates the permission table.
        /// </summary>
        /// <param name="deviceConfig">The device configuration.</param>
        /// <returns>The device permission table.</returns>
        public static Bll4PermissionTable CreatePermissionTable(DeviceConfig deviceConfig)
        {
            Bll4PermissionTable pt = new Bll4PermissionTable();
            if (deviceConfig.AccessSystemConfig == AccessSystemConfig.PermissionTable)
            {
                pt = deviceConfig.PermissionTable;
            }
            else
            {
                pt = Bll4.CreatePermissionTable(deviceConfig.AccessSystemConfig);

            }
            return pt;
        }

        #endregion Internal Static Methods

        #region Obsolete Methods

        [Obsolete("do not use any more!!!")]
        public static void ResetDeviceUserSettings()
        {
            Trace.Write("DeviceHelper.ResetDeviceUserSettings() entered", TraceLevel.DEBUG, "CDL-Helper", "CDL");
            Properties.Settings.Default.AccessSystemDeviceSerial = "";
            Properties.Settings.Default.AccessSystemConfig = AccessSystemConfig.None;
            Properties.Settings.Default.AccessSystemUpdate = new DateTime(1970, 1, 1);
            Properties.Settings.Default.Save();
            Trace.Write("DeviceHelper.ResetDeviceUserSettings() finished", TraceLevel.DEBUG, "CDL-Helper", "CDL");
        }

        #endregion Obsolete Methods

        #region Private Methods and Private Static Methods

        public static void SaveImprintToFile(Bitmap imprint)
        {
        }

        private struct PixelData
        {
            private byte _blue;
            private byte _green;
            private byte _red;

            public byte Blue
            {
                get
                {
                    return this._blue;
                }
                set
                {
                    this._blue = value;
                }
            }

            public byte Green
            {
                get
                {
                    return this._green;
                }
                set
                {
                    this._green = value;
                }
            }

            public byte Red
            {
                get
                {
                    return this._red;
                }
                set
                {
                    this._red = value;
                }
            }

            public static bool operator ==(PixelData a, PixelData b)
            {
                return ((a._blue == b._blue) && (a._green == b._green) && (a._red == b._red));
            }

            public static bool operator !=(PixelData a, PixelData b)
            {
                return !(a == b);
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }

                if ((!(obj is PixelData)))
                {
                    return false;
                }

                bool result = ((this._blue == ((PixelData)obj)._blue) &&
                               (this._green == ((PixelData)obj)._green) &&
                               (this._red == ((PixelData)obj)._red));
                return result;
            }

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }
        }

        static string _session = string.Empty;

        private DeviceHelper() {}

        #endregion Private Methods and Private Static Methods
    }
}
