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
    public class CitizenDisplayTests
    {
        private readonly DeviceFixture F;

        public CitizenDisplayTests(DeviceFixture fixture)
        {
            F = fixture;
        }

        /// <summary>A Citizen display on COM6 (code 1, GMDisplay's default type), as GuiDevice's display window makes it.</summary>
        private static GDisplay Citizen()
        {
            GDisplay display = new GDisplay();
            display.DisplayType.Code = GDeclaration.EDisplayType.EDTCitizen;
            display.Param = "COM6";
            display.Message = "Welcome";
            return display;
        }

        [Fact]
        public void CitizenDisplayShowsTheTestTextOnItsPort()
        {
            string output = Path.Combine(F.Root, "citizen.out");
            TcpListener pole = PoleDisplay.Program.Listen(0, output);
            File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"),
                "[Ports]\nCOM6=127.0.0.1:" + ((IPEndPoint)pole.LocalEndpoint).Port + "\n");
            GDisplay display = Citizen();
            // frmDisplay's Test: the factory's driver, started, shows the date and the message.
            GDisplayDriver driver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(display);
            Assert.NotNull(driver);
            Assert.True(driver.Init(), GBasic.GBGlobal.GB.Error.ToString());

            Assert.True(driver.Display("12/15/2026 10:00", display.Message));

            // Init clears and initialises the display; each text clears it and fills the two 20-character lines.
            byte[] expected = System.Text.Encoding.ASCII.GetBytes("\f\u001fC\0\f" + "12/15/2026 10:00".PadRight(20) + "Welcome".PadLeft(20));
            for (int i = 0; i < 30 && (!File.Exists(output) || new FileInfo(output).Length < expected.Length); i++)
                Thread.Sleep(100);
            driver.Dispose();
            pole.Stop();
            Assert.Equal(expected, DeviceFixture.Output(typeof(PoleDisplay.Program), output).Take(expected.Length).ToArray());
        }
    }
}
