using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using TorvoZo.Common.Ticketing;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class FirmwareSearchAndCapabilitiesTests
    {
        [Fact]
        public void FirmwareSearchSkipsAFileWithoutVersionDigits()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                File.WriteAllText(Path.Combine(folder, "ZHE0010203.hex"), "");
                File.WriteAllText(Path.Combine(folder, "ZHE0_notes.hex"), "");

                var updates = DeviceHelper.CollectFirmwareUpdate("Ly01", "ZHE0", ".hex", folder, SearchOption.TopDirectoryOnly, new Version(1, 0, 0));

                Assert.Single(updates);
                Assert.Equal(new Version(1, 2, 3), updates[0].FileVersion);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void CapabilitiesWithAFunctionSurviveSerialization()
        {
            DeviceCapabilities caps = new DeviceCapabilities();
            caps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);

            using (MemoryStream stream = new MemoryStream())
            {
                new BinaryFormatter().Serialize(stream, caps);
                stream.Position = 0;
                DeviceCapabilities copy = (DeviceCapabilities)new BinaryFormatter().Deserialize(stream);
                Assert.True(copy.HasFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard));
            }
        }
    }
}
