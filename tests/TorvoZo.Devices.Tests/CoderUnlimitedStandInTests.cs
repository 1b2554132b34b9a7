using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Bll4StandIn;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class CoderUnlimitedStandInTests
    {
        [Fact]
        public void Co460InitialisesOverUsbProtocolReadsWritesAndPrints()
        {
            string output = Path.GetTempFileName();
            Bll4Module module = new Bll4Module();
            TcpListener listener = CoderUnlimited.Program.Listen(0, output, module);
            CoderUnlimitedConfig config = new CoderUnlimitedConfig();
            config.DeviceSerialNumber = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            Co460Device device = (Co460Device)DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                Assert.Equal("460123", device.SerialNumber);
                DataCarrier dc = device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                Assert.Equal(module.SerialNumber, ((TorvoZo.Common.Identifications.DataCarrierDescriptor)dc.Identification).SerialNumber);

                DataCarrierModifier.CreateRFLayer(dc, 9, 77, new System.Collections.BitArray(DataCarrierHelper.CreateFixDataPrefix(new System.DateTime(2025, 6, 30), false)), new System.Collections.BitArray(0));
                device.WriteDataCarrier(dc, new DataCarrierWriteParams());
                RFLayer layer = Assert.Single(device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier.RetrieveLayers<RFLayer>());
                Assert.Equal(77, layer.CompanyNumber);

                using (Bitmap imprint = new Bitmap(320, 64))
                {
                    using (Graphics g = Graphics.FromImage(imprint))
                    {
                        g.Clear(Color.White);
                        g.FillRectangle(Brushes.Black, 0, 0, 32, 64);
                    }
                    device.PrintTicket(imprint, new TicketPrintParams());
                }
                Assert.Contains(File.ReadAllBytes(output), b => b == 0xFF);
                device.Release();
            }
            finally
            {
                device.Shutdown();
                listener.Stop();
            }
        }

        [Fact]
        public void Co460WritesTheBarcodeLayerMarkedForWriting()
        {
            string output = Path.GetTempFileName();
            TcpListener listener = CoderUnlimited.Program.Listen(0, output, new Bll4Module());
            CoderUnlimitedConfig config = new CoderUnlimitedConfig();
            config.DeviceSerialNumber = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            Co460Device device = (Co460Device)DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                DataCarrier dc = device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                DataCarrierModifier.CreateBarcodeLayer(dc, "12345678");
                device.WriteDataCarrier(dc, new DataCarrierWriteParams());

                BarcodeLayer barcode = Assert.Single(device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier.RetrieveLayers<BarcodeLayer>());
                Assert.Equal("12345678", System.Text.Encoding.ASCII.GetString(barcode.GetData()));
                device.Release();
            }
            finally
            {
                device.Shutdown();
                listener.Stop();
                File.Delete(output);
            }
        }
    }
}
