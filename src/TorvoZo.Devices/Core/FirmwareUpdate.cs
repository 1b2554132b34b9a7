using System;
using System.IO;

namespace TorvoZo.Devices
{
    /// <summary>A firmware file found for a device (or one of its sub devices) and its version.</summary>
    public class FirmwareUpdate
    {
        public FirmwareUpdate(string description, int? subDeviceId, Version installedFirmwareVersion, string fullFileName, Version fileVersion)
        {
            Description = description;
            SubDeviceId = subDeviceId;
            InstalledFirmwareVersion = installedFirmwareVersion;
            FullFileName = fullFileName;
            FileVersion = fileVersion;
        }

        public string Description { get; private set; }
        public int? SubDeviceId { get; private set; }
        public Version InstalledFirmwareVersion { get; private set; }
        public string FullFileName { get; private set; }
        public Version FileVersion { get; private set; }

        public string FileNameOnly
        {
            get { return Path.GetFileName(FullFileName); }
        }

        public override string ToString()
        {
            return string.Format("{0}: {1} ({2})", Description, FileNameOnly, FileVersion);
        }
    }
}
