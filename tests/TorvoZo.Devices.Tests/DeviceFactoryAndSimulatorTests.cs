using System;
using System.Drawing;
using System.Text;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class DeviceFactoryAndSimulatorTests
    {
        [Fact]
        public void FactoryCreatesTheDeviceTheConfigNamesMostDerivedFirst()
        {
            Assert.IsType<CoderSimulatorDevice>(DeviceFactory.CreateDevice(new CoderSimulatorConfig()));
            Assert.IsType<CoderSimulatorConsole>(DeviceFactory.CreateDevice(new CoderSimulatorConsoleConfig()));
            Assert.IsType<SerialNumberInputDevice>(DeviceFactory.CreateDevice(new ManualSerialNumberInputDeviceConfig()));
            Assert.IsType<KeyDetectorDuoDevice>(DeviceFactory.CreateDevice(new KeyDetectorDuoConfig()));
            Assert.IsType<Cox70TxDevice>(DeviceFactory.CreateDevice(new Cox70TxConfig()));
            Assert.IsType<SD705Device>(DeviceFactory.CreateDevice(new SD705Config()));
            Assert.IsType<WindowsPrinterDevice>(DeviceFactory.CreateDevice(new WindowsPrinterConfig()));
        }

        [Fact]
        public void SimulatorWritesPrintsTheBarcodeAndReadsTheWrittenCarrierBack()
        {
            CoderSimulatorConfig config = new CoderSimulatorConfig("sim-cycle");
            config.DeviceId = "sim-cycle";
            config.ReadRecentlyWrittenDataCarrier = true;
            CoderSimulatorDevice device = (CoderSimulatorDevice)DeviceFactory.CreateDevice(config);
            device.Initialize(DeviceInitializeOptions.None);
            try
            {
                Assert.True(device.Claim(1000));
                Assert.Equal("sim-cycle", device.SerialNumber);

                DataCarrier written = new DataCarrier(IdentificationHelper.CreateTicketIdentification(12u, 4711UL, false));
                written.AddNewBarcodeLayer(LayerAction.Create, BarcodeSymbology.Code2of5InterleavedGS1,
                    Encoding.ASCII.GetBytes("12345678"),
                    new BarcodePosition(5f, 5f, 40f, 10f, BarcodeDirection.LeftToRight, StringAlignment.Near));
                device.WriteDataCarrier(written, new DataCarrierWriteParams());

                Bitmap printed = device.Bitmap2;
                Assert.NotNull(printed);
                Assert.True(HasBlackPixel(printed));

                DataCarrierReadParams readParams = new DataCarrierReadParams();
                DataCarrierReadResult result = device.ReadDataCarrier(readParams, 1000);
                Assert.Equal(DataCarrierReadResult.ReadState.DataCarrierRead, result.State);
                Assert.Equal(written.Identification, result.DataCarrier.Identification);
                Assert.All(result.DataCarrier.Layers, layer => Assert.Equal(LayerAction.Read, layer.LayerAction));

                using (Bitmap imprint = new Bitmap(64, 32))
                {
                    using (Graphics g = Graphics.FromImage(imprint))
                        g.Clear(Color.White);
                    device.PrintTicket(imprint, new TicketPrintParams());
                    Assert.Equal(imprint.Size, device.Bitmap2.Size);
                    Assert.False(HasBlackPixel(device.Bitmap2));
                }
                device.Release();
            }
            finally
            {
                device.Shutdown();
            }
        }

        private static bool HasBlackPixel(Bitmap bitmap)
        {
            for (int y = 0; y < bitmap.Height; y++)
                for (int x = 0; x < bitmap.Width; x++)
                    if (bitmap.GetPixel(x, y).GetBrightness() < 0.5f)
                        return true;
            return false;
        }
    }
}
