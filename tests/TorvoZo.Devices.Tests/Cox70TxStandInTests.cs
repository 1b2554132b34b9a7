using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class Cox70TxStandInTests
    {
        [Fact]
        public void CoderInitialisesReadsWritesAndPrintsThroughTheCommunicationLayer()
        {
            string output = Path.GetTempFileName();
            Bll4StandIn.Bll4Module module = new Bll4StandIn.Bll4Module();
            TcpListener listener = Cox70TxCoder.Program.Listen(0, output, module);
            Cox70TxConfig config = new Cox70TxConfig();
            config.PortName = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            Device device = DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                Assert.Equal(module.ModuleId, ((IRFIDReader)device).GetId());
                Cox70TxDevice reader = (Cox70TxDevice)device;
                DataCarrierReadResult result = reader.ReadDataCarrier(new DataCarrierReadParams(), 3000);
                Assert.Equal(DataCarrierReadResult.ReadState.DataCarrierRead, result.State);
                DataCarrier dc = result.DataCarrier;
                Assert.Empty(dc.Layers);

                DataCarrierModifier.CreateRFLayer(dc, 5, 1234, new System.Collections.BitArray(new byte[] { 0x12, 0x34, 0x56 }), new System.Collections.BitArray(new byte[] { 0x01 }));
                reader.WriteDataCarrier(dc, new DataCarrierWriteParams());
                DataCarrier reread = reader.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                RFLayer layer = Assert.Single(reread.RetrieveLayers<RFLayer>());
                Assert.Equal(5, layer.ApplicationNumber);
                Assert.Equal(1234, layer.CompanyNumber);

                using (Bitmap imprint = new Bitmap(640, 1024))
                {
                    using (Graphics g = Graphics.FromImage(imprint))
                    {
                        g.Clear(Color.White);
                        g.FillRectangle(Brushes.Black, 0, 0, 8, 16);
                    }
                    reader.PrintTicket(imprint, new TicketPrintParams());
                }
                byte[] picture = File.ReadAllBytes(output);
                Assert.Equal((byte)'P', picture[0]);
                Assert.Contains(picture, b => b == 0xFF);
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
