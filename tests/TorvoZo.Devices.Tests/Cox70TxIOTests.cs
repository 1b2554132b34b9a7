using System.Collections.Generic;
using System.Linq;
using System.Text;
using TorvoZo.Communications;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class Cox70TxIOTests
    {
        /// <summary>Hands out the given chunks one per read, as a serial line does.</summary>
        private class ChunkedCommunication : DummyCommunication
        {
            private readonly Queue<byte[]> _chunks;

            public ChunkedCommunication(params byte[][] chunks) : base(new DummyProperties())
            {
                _chunks = new Queue<byte[]>(chunks);
            }

            public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
            {
                byte[] chunk = _chunks.Count > 0 ? _chunks.Dequeue() : new byte[0];
                chunk.CopyTo(data, 0);
                bytesRead = chunk.Length;
            }
        }

        /// <summary>US, control chars, command, hex data, checksum, EOT.</summary>
        private static byte[] Frame(string body)
        {
            byte sum = 0;
            foreach (char c in body)
                sum += (byte)c;
            return Encoding.ASCII.GetBytes("\x1F" + body + ((byte)~sum).ToString("X2") + "\x04");
        }

        [Fact]
        public void FrameSplitOverTwoReadsIsReadAndTheFollowingLowercaseFrameIsKept()
        {
            byte[] first = Frame("0100R1A2B"), second = Frame("0100Sab");
            Cox70TxIO io = new Cox70TxIO(new ChunkedCommunication(first.Take(5).ToArray(), first.Skip(5).Concat(second).ToArray()));

            Assert.Equal(new byte[] { (byte)'R', 0x1A, 0x2B }, io.ReadMessage(300));
            Assert.Equal(new byte[] { (byte)'S', 0xAB }, io.ReadMessage(300));
        }
    }
}
