/*
 * Read-only version data for a device: type, board, version number, date and text, serial number,
 * lists of serial and version entries, and type information.
 */
using System.Collections.Generic;

namespace TorvoZo.Devices
{
    public interface IVersionInfoProvider
    {
        string DeviceType { get; }
        string BoardId { get; }
        System.Version Version { get; }
        System.DateTime VersionDate { get; }
        string VersionString { get; }
        string SerialNumber { get; }
        IList<SerialNumberInfo> SerialNumberInfo { get;}
        IList<VersionInfo> VersionInfo  { get;}

        DeviceTypeInformation TypeInformation { get; }
    }
}
