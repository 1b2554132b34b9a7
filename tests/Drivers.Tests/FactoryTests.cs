using GDevice;
using Xunit;

namespace Drivers.Tests
{
    [Collection("Device")]
    public class FactoryTests
    {
        public FactoryTests(DeviceFixture fixture)
        {
        }

        [Fact]
        public void PrintTaskGetsTheDriverOfTheConfiguredPrinterType()
        {
            // GDevice.ini of the fixture names printer 1 an Epson TM88.
            GPrinterDriver driver = GTSKPrinting.GGTskPrinting.CreatePrinterDriver(GPrinter.GetPrinter(1));

            Assert.IsType<GDrvTM88.GGDrvTM88>(driver);
            Assert.Same(GPrinter.GetPrinter(1), driver.Printer);
        }
    }
}
