using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class DeviceActionTests
    {
        // A reader's custom sound, stored and read back, still sounds the same.
        [Fact]
        public void ACustomSoundKeepsItsEntriesThroughSerialization()
        {
            var stream = new MemoryStream();
            new BinaryFormatter().Serialize(stream, new SoundAction("Accepted", 3000, 50));
            stream.Position = 0;
            var sound = (SoundAction)new BinaryFormatter().Deserialize(stream);

            Assert.Equal(3000, sound.Frequency);
            Assert.Equal(50, sound.Duration);
        }
    }
}
