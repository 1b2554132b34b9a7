using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using GDevice;
using Xunit;

namespace Drivers.Tests
{
    [Collection("Device")]
    public class DisplayDriverTests
    {
        private readonly DeviceFixture F;

        public DisplayDriverTests(DeviceFixture fixture)
        {
            F = fixture;
        }

        private static GDisplay Kc350(string port)
        {
            GDisplay display = new GDisplay();
            display.DisplayType.Code = GDeclaration.EDisplayType.EDTKC350;
            display.Param = port;
            return display;
        }

        [Fact]
        public void TwoLinesReachTheDisplayPaddedToTwentyWithItsCharacterSet()
        {
            string output = Path.Combine(F.Root, "kc350.out");
            TcpListener display = PoleDisplay.Program.Listen(0, output);
            string port = "127.0.0.1:" + ((IPEndPoint)display.LocalEndpoint).Port;
            GDisplayDriver driver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(Kc350(port));
            Assert.True(driver.Init(), GBasic.GBGlobal.GB.Error.ToString());
            Thread.Sleep(300);
            long before = new FileInfo(output).Length;

            Assert.True(driver.Display("Caf\u00e9 5\u20ac", "Total 12.50"));

            byte[] expected = new byte[] { 0x1A }
                .Concat(System.Text.Encoding.ASCII.GetBytes("Cafe 5")).Concat(new byte[] { 128 })
                .Concat(System.Text.Encoding.ASCII.GetBytes(new string(' ', 13) + "Total 12.50" + new string(' ', 9))).ToArray();
            for (int i = 0; i < 30 && new FileInfo(output).Length < before + expected.Length; i++)
                Thread.Sleep(100);
            driver.Dispose();
            display.Stop();
            Assert.Equal(expected, DeviceFixture.Output(typeof(PoleDisplay.Program), output).Skip((int)before).Take(expected.Length).ToArray());
        }

        [Fact]
        public void DisplayOnAMissingPortFailsToStartWithAWarning()
        {
            string port = Path.Combine(F.Root, "NOPORT");
            GDisplayDriver driver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(Kc350(port));

            Assert.False(driver.Init());
            Assert.Contains("cannot open " + port, GBasic.GBGlobal.GB.Error.ToString());
        }
    }
}
