using System;

namespace TorvoZo.Devices
{
    /// <summary>Version data of a device component as the device reports it.</summary>
    public class ExtendedVersionInfo
    {
        public string DeviceType { get; set; }
        public string BoardId { get; set; }
        public string SerialNumber { get; set; }
        public byte HwVersion { get; set; }
        public byte Release { get; set; }
        public byte Update { get; set; }
        public byte Revision { get; set; }
        public DateTime VersionDate { get; set; }
        public bool BootKernel { get; set; }
        public string VersionString { get; set; }

        /// <summary>Firmware version built of release, update and revision.</summary>
        public Version FwVersion
        {
            get { return new Version(Release, Update, Revision); }
        }
    }

    /// <summary>Version data of a device's application firmware.</summary>
    public class ApplicationVersionInfo : ExtendedVersionInfo
    {
    }

    /// <summary>Version data of a device's bootloader.</summary>
    public class BootloaderVersionInfo : ExtendedVersionInfo
    {
    }

    /// <summary>Version data of a device's script package.</summary>
    public class ScriptPackageVersionInfo : ExtendedVersionInfo
    {
        /// <summary>Chip id part of the package identifier.</summary>
        public string PackagePrefix { get; set; }
    }
}
