using System.IO;
using System.Net;
using System.Net.Sockets;
using Bll4StandIn;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class EvolisStandInTests
    {
        [Fact]
        public void RedLayerOfAColourPictureTakesItsRedDots()
        {
            using (System.Drawing.Bitmap picture = new System.Drawing.Bitmap(2, 1))
            {
                picture.SetPixel(0, 0, System.Drawing.Color.Red);
                picture.SetPixel(1, 0, System.Drawing.Color.Blue);
                // 5 bits per dot: full red is 31, none 0
                Assert.Equal(new byte[] { 31, 0 }, new EvolisColorDataCompression(picture, System.Drawing.KnownColor.Red, 5).GetData());
            }
        }

        [Fact]
        public void CardPrinterInitialisesReadsThroughItsEncoderAndPrintsATestCard()
        {
            string output = Path.GetTempFileName();
            Bll4Module module = new Bll4Module();
            TcpListener printer = global::EvolisPrinter.Program.Listen(0, output);
            TcpListener encoder = KeyDetectorDuoReader.Program.Listen(0, module);
            EvolisPrinterConfig config = new EvolisPrinterConfig();
            config.CommConfigs.Add(new EvolisCommunicationConfig("127.0.0.1:" + ((IPEndPoint)printer.LocalEndpoint).Port));
            config.SecondaryCommConfigs.Add(new SerialCommunicationConfig("127.0.0.1:" + ((IPEndPoint)encoder.LocalEndpoint).Port,
                EBaudrate.BD19200, EParity.PA_NoParity, EDataBits.DB_8, EStopBits.SB_One, EFlowControl.FC_Hardware));
            config.SecondaryCommConfigs.Add(new TorvoZoKeyDetectorProtocolConfig());
            EvolisPrinterDevice device = (EvolisPrinterDevice)DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(3000));
                Assert.Equal("E4711", device.SerialNumber);
                DataCarrier dc = device.ReadDataCarrier(new DataCarrierReadParams(), 3000).DataCarrier;
                Assert.Equal(module.SerialNumber, ((TorvoZo.Common.Identifications.DataCarrierDescriptor)dc.Identification).SerialNumber);

                ((EvolisPrinterDeviceSO)device.DeviceSO).PrintTestCard(new TicketTestCardParams());
                byte[] card = File.ReadAllBytes(output);
                Assert.Equal((byte)'P', card[0]);
                device.Release();
            }
            finally
            {
                device.Shutdown();
                printer.Stop();
                encoder.Stop();
            }
        }
    }
}
