using System;

using System.Linq;
using System.Net;
using System.Net.Sockets;
using TorvoZo.Communications;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class Bll4StandInTests
    {
        private static Communication Connect(out TcpListener listener, Bll4StandIn.Bll4Module module)
        {
            listener = Cox70TxCoder.Program.Listen(0, System.IO.Path.GetTempFileName(), module);
            SerialProperties props = new SerialProperties();
            props.PortName = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            Communication comm = new SerialCommunication(props);
            comm.Connect();
            return comm;
        }

        [Fact]
        public void LayerWrittenThroughCox70FramesIsReadBackAndDeletedLayerIsGone()
        {
            TcpListener listener;
            Bll4StandIn.Bll4Module module = new Bll4StandIn.Bll4Module();
            Communication comm = Connect(out listener, module);
            try
            {
                Bll4 bll4 = new Bll4(new Cox70TxIO(comm), new object());
                Assert.Equal(module.ModuleId, bll4.GetId());

                Bll4.Directory directory = bll4.ReadDirectory(Bll4.ReadUnit.InternalAntenna, Bll4.ReadFlags.ChipFlags);
                Assert.Equal(module.ChipId, directory.ChipId);
                Assert.Equal(module.SerialNumber, directory.SerialNumber);
                Assert.Equal(module.ChipFlags, directory.ChipFlagsBytes);
                Assert.Empty(directory.DirectoryEntries);

                System.Collections.BitArray fixedBits = new System.Collections.BitArray(new bool[] { true, false, true, true, false, false, true, false, true, true, true });
                System.Collections.BitArray variableBits = new System.Collections.BitArray(new bool[] { false, true, true });
                int number = bll4.CreateLayer(directory, 5, 1234, new Bll4.LayerData(fixedBits, variableBits), Bll4.WriteFlags.Verify);

                PhysicalCardDataCollection read = bll4.ReadTorvoZo(Bll4.ReadUnit.InternalAntenna, Bll4.ReadFlags.ChipFlags);
                Bll4.Layer layer = PhysicalCardDataUtils.CardDataListExtractFirstBllLayer(read);
                Assert.Equal(number, layer.LayerNumber);
                Assert.Equal(5, layer.ApplicationNumber);
                Assert.Equal(1234, layer.CompanyNumber);
                Assert.Equal<bool>(fixedBits.Cast<bool>(), layer.LevelData.FixedBits.Cast<bool>());
                Assert.Equal<bool>(variableBits.Cast<bool>(), layer.LevelData.VariableBits.Cast<bool>());

                bll4.DeleteLayer(directory, number);
                Bll4DeviceException error = Assert.Throws<Bll4DeviceException>(() => bll4.ReadLayer(directory, (byte)number));
                Assert.Equal(Bll4ErrorCode.ReadError, error.Bll4ErrorCode);
            }
            finally
            {
                comm.Disconnect();
                listener.Stop();
            }
        }

        [Fact]
        public void NoChipInTheFieldMeansNoDataCarrierPresent()
        {
            TcpListener listener;
            Bll4StandIn.Bll4Module module = new Bll4StandIn.Bll4Module();
            module.ChipPresent = false;
            Communication comm = Connect(out listener, module);
            try
            {
                Co460Bll4Device bll4 = new Co460Bll4Device(new Cox70TxIO(comm), new object());
                Assert.False(bll4.IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna));
                module.ChipPresent = true;
                Assert.True(bll4.IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna));
            }
            finally
            {
                comm.Disconnect();
                listener.Stop();
            }
        }
    }
}
