using System.Net;
using System.Net.Sockets;
using Bll4StandIn;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class ReaderStandInTests
    {
        [Fact]
        public void SD805InitialisesOverSio450AndWritesAndReadsALayer()
        {
            Bll4Module module = new Bll4Module();
            TcpListener listener = TicketReader.Program.Listen(0, "TRunlimd", module);
            SD805Config config = new SD805Config();
            config.PortName = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            Device device = DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                Assert.Equal(module.ModuleId.ToString(), device.SerialNumber);
                TicketReaderFamilyDeviceSO reader = (TicketReaderFamilyDeviceSO)((ClientDevice)device).DeviceSO;
                DataCarrier dc = reader.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                Assert.Empty(dc.Layers);

                DataCarrierModifier.CreateRFLayer(dc, 7, 99, new System.Collections.BitArray(new byte[] { 0xA5, 0x5A }), new System.Collections.BitArray(8));
                reader.WriteDataCarrier(dc, new DataCarrierWriteParams());
                RFLayer layer = Assert.Single(reader.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier.RetrieveLayers<RFLayer>());
                Assert.Equal(7, layer.ApplicationNumber);
                Assert.Equal(99, layer.CompanyNumber);
                device.Release();
            }
            finally
            {
                device.Shutdown();
                listener.Stop();
            }
        }

        [Fact]
        public void KeyDetectorDuoInitialisesOverItsProtocolAndWritesAndReadsALayer()
        {
            Bll4Module module = new Bll4Module();
            TcpListener listener = KeyDetectorDuoReader.Program.Listen(0, module);
            KeyDetectorDuoConfig config = new KeyDetectorDuoConfig();
            config.PortName = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            KeyDetectorDuoDevice device = (KeyDetectorDuoDevice)DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                Assert.Equal(module.ModuleId, device.GetId());
                DataCarrier dc = device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                Assert.Equal(module.SerialNumber, ((TorvoZo.Common.Identifications.DataCarrierDescriptor)dc.Identification).SerialNumber);

                DataCarrierModifier.CreateRFLayer(dc, 3, 42, new System.Collections.BitArray(DataCarrierHelper.CreateFixDataPrefix(new System.DateTime(2025, 1, 31), false)), new System.Collections.BitArray(0));
                device.WriteDataCarrier(dc, new DataCarrierWriteParams());
                RFLayer layer = Assert.Single(device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier.RetrieveLayers<RFLayer>());
                Assert.Equal(42, layer.CompanyNumber);
                device.Release();
            }
            finally
            {
                device.Shutdown();
                listener.Stop();
            }
        }
    }
}
