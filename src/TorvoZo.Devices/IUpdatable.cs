using System;
using System.Collections.ObjectModel;
using System.IO;

namespace TorvoZo.Devices
{
    /// <summary>
    /// IDs are hex strings with two characters per byte: a 4-byte device ID gives 8 characters in
    /// DeviceId, a 3-byte one gives 6.
    /// </summary>
    public interface IUpdatable
    {
        bool IsWirelessConnection();

        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        /// <summary>
        /// Provide the device ID in a hex String:
        /// complete 4 Byte for device which has a camera module or the first 3 Bytes for the rest of the world...
        /// </summary>
        string DeviceId { get; }
        
        /// <summary>
        /// Provide the complete serial number in a hex string:
        /// The pure pattern is not pemitted in update file name anymore.
        /// pattern: AAAA ssss XX
        /// AAAA: device ID in hex Byte row shown in nibble order (complete 4 Byte for device which has a camera module...)
        /// ssss: serial number in dec chars
        /// XX: version number
        /// For device which has no camera module there is just a one Byte camera value
        /// pattern: AA ssss XX (...the rest of the world) instead of AAAA
        /// </summary>
        [Obsolete("use property 'IUpdatable.DeviceId' instead!")]
        string CompleteDeviceSerialNumber { get; }

        /// <summary>
        /// Provide the pure serial number in a string
        /// </summary>
        string DeviceSerialNumber { get; }

        FileFilterCollection CreateFirmwareFileNameFilter();

        /// <summary>
        /// Judged by the name; CanHandleFirmwareFile also requires that the file fits this device.
        /// </summary>
        bool IsFirmwareFileNameCorrect(string fileName);

        /// <summary>
        /// Test if the file has the right pattern and the pattern fits this target.
        /// </summary>
        /// <param name="fileName">file path</param>
        /// <returns>'true' if this file can be processed here</returns>
        bool CanHandleFirmwareFile(string fileName);

        /// <summary>
        /// This method collects all the firmware updates to a complete current file collection.
        /// This collection needs not fit this target.
        /// </summary>
        /// <param name="directoryName">actual import file directory path</param>
        /// <returns>collection of firmware updats</returns>
        Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption);

        /// <summary>
        /// Takes the same kind of directory as CollectFirmwareUpdate, whose result need not fit
        /// this device; the longer overloads add whether subdirectories are searched and
        /// useDirectoryVersion.
        /// </summary>
        Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory);
        Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption);
        Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion);

        /// <summary>
        /// Update this device with this firmware update.
        /// </summary>
        /// <param name="firmwareUpdate">wished firmware update</param>
        void UpdateFirmware(FirmwareUpdate firmwareUpdate);

        /// <summary>
        /// Update this device with this firmware update.
        /// </summary>
        /// <param name="fileName">path to the firmware file</param>
        void UpdateFirmware(string fileName);

        /// <summary>
        /// Update this device with this firmware update.
        /// </summary>
        /// <param name="fileName">path to the firmware file</param>
        /// <param name="subDeviceId">sub device ID (e.g. camera module)</param>
        void UpdateFirmware(string fileName, int subDeviceId);
    }
}
