using System;
using System.Collections.Generic;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Low-level device of the coder simulator: a coder without hardware on a dummy link, whose
    /// link identification serves as its serial number.
    /// </summary>
    public class CoderSimulator : BaseDevice
    {
        public CoderSimulator(Communication comm)
            : base(comm)
        {
        }

        protected override DeviceTypeInformation CreateTypeInformation()
        {
            return new DeviceTypeInformation("CoderSimulator", "Main", "CoderSimulator");
        }

        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> serialNumberInfoCollection = new List<SerialNumberInfo>();
            if (!string.IsNullOrEmpty(SerialNumber))
                serialNumberInfoCollection.Add(new SerialNumberInfo("CoderSimulator", "Main", SerialNumber));
            return serialNumberInfoCollection;
        }

        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> versionInfoCollection = new List<VersionInfo>();
            versionInfoCollection.Add(new VersionInfo("CoderSimulator", "Main", BoardId, "Appl", Version));
            return versionInfoCollection;
        }

        public override bool IsAlive()
        {
            return Communication.IsConnected();
        }

        public override void Connect()
        {
            lock (Synchronizer)
            {
                if (ConnectionState == ConnectionState.Connected)
                    return;
                Communication.Connect();
                DummyProperties props = Communication.GetProperties() as DummyProperties;
                string identification = props != null ? props.Identification : string.Empty;
                Version version = typeof(CoderSimulator).Assembly.GetName().Version;
                ApplyVersionInformation("CoderSimulator", "Simulator", identification, version, DateTime.Today,
                    "CoderSimulator V" + version.ToString(), CreateTypeInformation(), false);
                SetDeviceState(DeviceState.Normal);
                SetConnectionState(ConnectionState.Connected);
            }
        }

        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                Communication.Disconnect();
                SetDeviceState(DeviceState.Unknown);
                SetConnectionState(ConnectionState.Disconnected);
                ResetVersionInformation();
            }
        }
    }
}
