using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using GDevice;
using Xunit;

namespace Drivers.Tests
{
    [Collection("Device")]
    public class FactoryTests
    {
        private readonly DeviceFixture F;

        public FactoryTests(DeviceFixture fixture)
        {
            F = fixture;
        }

        /// <summary>A printer as mdiPrinter's GetData makes it, its driver made and started as Configure &amp; Test does.</summary>
        internal static GPrinterDriver Start(GDeclaration.EPrinterType type, string name, string param)
        {
            GPrinter printer = new GPrinter();
            printer.PrinterType = GPrinterType.GetKnownPrinterType(type);
            printer.PrinterName = name;
            printer.Param = param;
            GPrinterDriver driver = GPrinterFactory.GGPrinterFactory.CreatePrinterDriver(printer);
            string error = null;
            Assert.True(driver.Init(false, ref error), error);
            return driver;
        }

        [Fact]
        public void PrintTaskGetsTheDriverOfTheConfiguredPrinterType()
        {
            // GDevice.ini of the fixture names printer 1 an Epson TM88.
            GPrinterDriver driver = GTSKPrinting.GGTskPrinting.CreatePrinterDriver(GPrinter.GetPrinter(1));

            Assert.IsType<GDrvTM88.GGDrvTM88>(driver);
            Assert.Same(GPrinter.GetPrinter(1), driver.Printer);
        }

        [Fact]
        public void PrinterToAFolderWritesItsTestTicketAsAFileThere()
        {
            string folder = Path.Combine(F.Root, "Tickets");
            Directory.CreateDirectory(folder);
            // The XML printer is the type whose connection is a folder (ECDisk).
            GPrinterDriver driver = Start(GDeclaration.EPrinterType.EPTBGenericXML, "Folder", "DISC," + folder);

            Assert.True(driver.ConfigureAndTest(true));

            driver.Dispose();
            Assert.Equal("Folder test\r\n\f", File.ReadAllText(Path.Combine(folder, "Folder test.prn")));
        }

        [Fact]
        public void CoderUnlimitedOnUsbIsReachedWhereThePortSettingsPlaceIt()
        {
            TcpListener coder = CoderUnlimited.Program.Listen(0, Path.Combine(F.Root, "coder.pbm"), new Bll4StandIn.Bll4Module());
            File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"),
                "[USB]\n460123=1411,0001,127.0.0.1:" + ((IPEndPoint)coder.LocalEndpoint).Port + "\n");
            // "USB,": the first coder present.
            GDrvCoUnlimited.GGDrvCoUnlimited driver = (GDrvCoUnlimited.GGDrvCoUnlimited)Start(GDeclaration.EPrinterType.EPTCoUnlimited1S, "Coder", "USB,");
            try
            {
                Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, driver.GetStatus());
                Assert.StartsWith("Co460 1.4.2 - 460123", driver.GetVersionString());
            }
            finally
            {
                driver.Dispose();
                coder.Stop();
            }
        }

        [Fact]
        public void FingerprintPrinterReadsItsStatusFromThePrinterOnItsSerialPort()
        {
            TcpListener printer = TicketPrinter.Program.Listen(0, Path.Combine(F.Root, "f4.out"));
            File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"),
                "[Ports]\nCOM9=127.0.0.1:" + ((IPEndPoint)printer.LocalEndpoint).Port + "\n");
            GPrinterDriver driver = Start(GDeclaration.EPrinterType.EPTINTERMECF4, "F4", "COM9,38400,N,8,1");
            try
            {
                Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, driver.GetStatus());
            }
            finally
            {
                driver.Dispose();
                printer.Stop();
            }
        }

        [Fact]
        public void PrinterTypeReaderReadsTheCardThroughItsPrinter()
        {
            // The key-card unit of COM9 answers at [Reader] BasePort + 8 of GKDLibCS.ini.
            new System.Threading.Thread(() => KDReader.Program.Main(new[] { "8" })) { IsBackground = true }.Start();
            for (int i = 0; i < 50 && !System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(e => e.Port == 5308); i++)
                System.Threading.Thread.Sleep(100);
            GPrinter printer = new GPrinter();
            printer.PrinterType = GPrinterType.GetKnownPrinterType(GDeclaration.EPrinterType.EPTKeyDuo);
            printer.PrinterName = "Key cards";
            printer.Param = "COM9,19200,N,8,1";
            GReader reader = new GReader();
            reader.SetReaderPrinter(printer);

            Assert.True(GDriverFactory.GReaderFactory.InitReaderDriver(reader));
            string data = null, serial = null;
            bool read = reader.ReaderDriver.ReadCard(GDeclaration.EPaperSource.RFReader, ref data, ref serial, false);
            reader.DisposeDriver();

            Assert.True(read);
            Assert.StartsWith("12-34567", serial);
        }

        [Fact]
        public void TicketReaderReadsTheCardOnTheReaderOfItsFamily()
        {
            Bll4StandIn.Bll4Module chip = new Bll4StandIn.Bll4Module();
            TcpListener reader = TicketReader.Program.Listen(0, "TRwaldsk", chip);
            File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"),
                "[Ports]\nCOM8=127.0.0.1:" + ((IPEndPoint)reader.LocalEndpoint).Port + "\n");
            GPrinterDriver driver = Start(GDeclaration.EPrinterType.TICKETREADER, "Ticket reader", "COM8,115200,N,8,1");
            GRequest request = new GRequest();
            try
            {
                Assert.True(((IPrinterReadPermission)driver).GetSerialNumber(request));
            }
            finally
            {
                driver.Dispose();
                reader.Stop();
            }
            Assert.Equal(chip.ChipId + "-" + chip.SerialNumber, request.SerialNumber.Value);
        }

        [Fact]
        public void EvolisCodesTheCardUnderItsKeyDetectorThenPrintsItsPage()
        {
            Bll4StandIn.Bll4Module chip = new Bll4StandIn.Bll4Module();
            TcpListener keyDetector = KeyDetectorDuoReader.Program.Listen(0, chip);
            File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"),
                "[Ports]\nCOM7=127.0.0.1:" + ((IPEndPoint)keyDetector.LocalEndpoint).Port + "\n");
            // Its key detector: the gate model on COM7, as its dialog saves it.
            File.WriteAllText(Path.Combine(F.Root, "LocalIni", "GEvoSB.ini"), "[Database]\nMessage=Message\\GMGEvoSB.mdb\n[Param]\nPort=7\nKDModel=2\n");
            GPrinterDriver driver = Start(GDeclaration.EPrinterType.EPTEvolisSB, "Evolis", "LPT1,");
            GRequest request = new GRequest();
            request.CashDeskCode.Value = "C1";
            request.Code.Value = "E-1";
            request.LocalPrinterCode = 1;
            request.Quantity = 1;
            request.PaperSource = GDeclaration.EPaperSource.EPSKeyCardStack1;
            request.RFields.Add(new GRField { Info = "Adult" });
            // A bar code as the layout editor makes it: New (left to right), with Style 1 typed so that its digits print.
            request.RFields.Add(new GRField { FieldType = GDeclaration.EFieldType.BarCode, Info = "12345678", Style = 1,
                WritingDirection = (short)GDeclaration.EFieldWritingDirection.EFWDLeftToRight, Location = new System.Drawing.PointF(10, 10), YDim = 2 });
            string page = Path.Combine(F.Root, "PRINT", "sbEvPrinter.txt");
            try
            {
                string text = "";
                Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, driver.Edit(request, ref text));
            }
            finally
            {
                driver.Dispose();
                keyDetector.Stop();
            }
            Assert.Equal(chip.ChipId + "-" + chip.SerialNumber, request.SerialNumber.Value);
            string printed = File.ReadAllText(page);
            Assert.Contains("\"Adult\"", printed);
            Assert.Contains("\"12345678\"", printed);
            // The bar code is drawn on the page, a quarter turned (reading upward): taller than wide.
            System.Text.RegularExpressions.Match drawing = System.Text.RegularExpressions.Regex.Match(printed, @"drawing \d+,\d+ (\d+)x(\d+)");
            Assert.True(drawing.Success, printed);
            Assert.True(int.Parse(drawing.Groups[2].Value) > 2 * int.Parse(drawing.Groups[1].Value), drawing.Value);
        }

        [Fact]
        public void EvolisNumbersAnAutoIncrementFieldFromItsValueOnTheFirstCard()
        {
            File.WriteAllText(Path.Combine(F.Root, "LocalIni", "GEvoSB.ini"), "[Database]\nMessage=Message\\GMGEvoSB.mdb\n");
            GPrinterDriver driver = Start(GDeclaration.EPrinterType.EPTEvolisSB, "Evolis", "LPT1,");
            GRequest request = new GRequest();
            request.CashDeskCode.Value = "C1";
            request.Code.Value = "E-2";
            request.LocalPrinterCode = 1;
            request.Quantity = 3;
            request.PaperSource = GDeclaration.EPaperSource.EPSPaper;
            request.RFields.Add(new GRField { Info = "100", AutoIncr = 1 });
            string page = Path.Combine(F.Root, "PRINT", "sbEvPrinter.txt");
            long start = File.Exists(page) ? new FileInfo(page).Length : 0;
            try
            {
                string text = "";
                Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, driver.Edit(request, ref text));
            }
            finally
            {
                driver.Dispose();
            }
            string printed = File.ReadAllText(page).Substring((int)start);
            Assert.Equal(new[] { "\"100\"", "\"101\"", "\"102\"" },
                System.Text.RegularExpressions.Regex.Matches(printed, "\"1\\d\\d\"").Cast<System.Text.RegularExpressions.Match>().Select(m => m.Value));
        }
    }
}
