using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using GDevice;
using Xunit;

namespace Drivers.Tests
{
    /// <summary>
    /// GDevice initialised once on a copy of the install folder holding one printer, so that the
    /// queue files written by the tests stay out of g7/.
    /// </summary>
    public class DeviceFixture : IDisposable
    {
        public readonly string Root;
        public readonly GGDevice GDev;

        public DeviceFixture()
        {
            Root = Path.Combine(Path.GetTempPath(), "DriversTests" + Process.GetCurrentProcess().Id);
            Directory.CreateDirectory(Path.Combine(Root, "Ini"));
            Directory.CreateDirectory(Path.Combine(Root, "LocalIni"));
            string g7 = Environment.GetEnvironmentVariable("G7PATH");
            // The shipped settings, the drivers' own (LocalIni) among them.
            foreach (string ini in Directory.GetFiles(Path.Combine(g7, "Ini")))
                File.Copy(ini, Path.Combine(Root, "Ini", Path.GetFileName(ini)), true);
            foreach (string ini in Directory.GetFiles(Path.Combine(g7, "LocalIni")))
                File.Copy(ini, Path.Combine(Root, "LocalIni", Path.GetFileName(ini)), true);
            // No access control: a key card counts as coded once its reader has read it.
            File.WriteAllText(Path.Combine(Root, "Ini", "GSDControl.ini"), "[Param]\nAccessControl=\n");
            File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"),
                "[Ixnorel]\nVersion=7\n[Database]\nGDevice=GDevice\nMessage=Message\\GMGDevice.mdb\n" +
                "[Device]\nNumberOfCompany=0\nNumberOfPrinter=1\nNumberOfReader=0\n" +
                "[Printer1]\nType=" + (int)GDeclaration.EPrinterType.EPTEpsonTM88 + "\nName=Receipt\nParam=\ndx=0\ndy=0\ncut=0\n" +
                "PaperSource_" + (int)GDeclaration.EPaperSource.EPSPaper + "=1-PAPER\n");
            Environment.SetEnvironmentVariable("G7PATH", Root);
            GDev = new GDevGlobal().GDev;
            if (!GDev.Init()) throw new InvalidOperationException("GDevice Init failed");
        }

        public void Dispose()
        {
            Directory.Delete(Root, true);
        }

        // A stand-in's output file, read between the writes of its connection threads, which each
        // write under the stand-in's lock (its type).
        public static byte[] Output(Type standIn, string path)
        {
            lock (standIn)
                return File.ReadAllBytes(path);
        }
    }

    [CollectionDefinition("Device")]
    public class DeviceCollection : ICollectionFixture<DeviceFixture> { }

    [Collection("Device")]
    public class PrinterDriverTests
    {
        private readonly DeviceFixture F;

        public PrinterDriverTests(DeviceFixture fixture)
        {
            F = fixture;
        }

        private GRequest Queue(string code, short quantity, params string[] texts)
        {
            return Queue(code, quantity, System.Array.ConvertAll(texts, t => new GRField { Info = t }));
        }

        private GRequest Queue(string code, short quantity, params GRField[] fields)
        {
            GRequest request = new GRequest();
            request.CashDeskCode.Value = "C1";
            request.Code.Value = code;
            request.LocalPrinterCode = 1;
            request.DistantPrinterCode = 1;
            request.Quantity = quantity;
            request.PaperSource = GDeclaration.EPaperSource.EPSPaper;
            foreach (GRField field in fields)
                request.RFields.Add(field);
            Assert.True(request.AddNew());
            return request;
        }

        private GRequest Served(GRequest request)
        {
            GRequest result = new GRequest();
            GBasic.GBString cashDesk = request.CashDeskCode, code = request.Code;
            short local = request.LocalPrinterCode, distant = request.DistantPrinterCode;
            Assert.True(F.GDev.FindRequestInProcess(ref cashDesk, ref code, ref local, ref distant, ref result));
            result.DeleteInProcess(true);
            return result;
        }

        private bool Serve()
        {
            return GTSKPrinting.GGTskPrinting.ServeNext(F.GDev, p => new GDrvTM88.GGDrvTM88(p));
        }

        [Fact]
        public void QueuedRequestReachesThePrinterAsOneJobPerCopy()
        {
            string output = Path.Combine(F.Root, "tm88.out");
            TcpListener printer = TicketPrinter.Program.Listen(0, output);
            GPrinter.GetPrinter(1).Param = "127.0.0.1:" + ((IPEndPoint)printer.LocalEndpoint).Port;
            GRequest request = Queue("R-1", 2, "Adult", "Day ticket");

            Assert.True(Serve());

            GRequest served = Served(request);
            Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, served.Status);
            Assert.Equal((short)2, served.NumberOfPrinted);
            string job = "\x1b@Adult\nDay ticket\n\x1b" + "d\x03\x1dV\x01";
            for (int i = 0; i < 50 && (!File.Exists(output) || new FileInfo(output).Length < 2 * job.Length); i++)
                Thread.Sleep(100);
            printer.Stop();
            Assert.Equal(job + job, Encoding.GetEncoding(28591).GetString(DeviceFixture.Output(typeof(TicketPrinter.Program), output)));
        }

        [Fact]
        public void BarcodeFieldReachesThePrinterAsItsBarcodeInTheFieldsFormat()
        {
            string output = Path.Combine(F.Root, "barcode.out");
            TcpListener printer = TicketPrinter.Program.Listen(0, output);
            GPrinter.GetPrinter(1).Param = "127.0.0.1:" + ((IPEndPoint)printer.LocalEndpoint).Port;
            GRField field = new GRField();
            field.FieldType = GDeclaration.EFieldType.BarCode;
            field.Format = (int)GDeclaration.EBarCodeFormat.EAN13;
            field.YDim = 10;
            field.Info = "7612345678900";
            GRequest request = Queue("R-3", 1, field);

            Assert.True(Serve());

            Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, Served(request).Status);
            // GS h 71 (10 mm at 180 dpi), GS H 0, GS k 67 (EAN13) 13 digits.
            string job = "\x1b@\x1dh\x47\x1dH\x00\x1dk\x43\r7612345678900\n\x1b" + "d\x03\x1dV\x01";
            for (int i = 0; i < 50 && (!File.Exists(output) || new FileInfo(output).Length < job.Length); i++)
                Thread.Sleep(100);
            printer.Stop();
            Assert.Equal(job, Encoding.GetEncoding(28591).GetString(DeviceFixture.Output(typeof(TicketPrinter.Program), output)));
        }

        [Fact]
        public void CoderBarcodeFieldReachesItAsTheCox70BarcodeCommand()
        {
            // Printer 1 as an SD370 TX (a COx70) on the recording stand-in.
            GPrinter printer = GPrinter.GetPrinter(1);
            GPrinterType type = printer.PrinterType;
            string output = Path.Combine(F.Root, "sd370.out");
            TcpListener listener = TicketPrinter.Program.Listen(0, output);
            printer.PrinterType = GPrinterType.GetKnownPrinterType(GDeclaration.EPrinterType.EPTSD370_TX_3);
            printer.Param = "127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port;
            try
            {
                GRField field = new GRField();
                field.FieldType = GDeclaration.EFieldType.BarCode;
                field.Format = (int)GDeclaration.EBarCodeFormat.Interleaved2Of5Check;
                field.WritingDirection = (short)GDeclaration.EFieldWritingDirection.EFWDTopToBottom;
                field.Location = new System.Drawing.PointF(10, 20);
                field.YDim = 10;
                field.Info = "12345678";
                GRequest request = Queue("S-1", 1, field);

                Assert.True(GTSKPrinting.GGTskPrinting.ServeNext(F.GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver));

                Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, Served(request).Status);
                // Row (85.725 - 20 - 10) mm = 658 dots, column 10 mm = 118 dots, top to bottom, 120/12 mm high.
                string job = "\x1b" + "B 658 118 1 1 0 2 120 0 12345678\r\f";
                for (int i = 0; i < 50 && (!File.Exists(output) || new FileInfo(output).Length < job.Length); i++)
                    Thread.Sleep(100);
                Assert.Equal(job, Encoding.GetEncoding(28591).GetString(DeviceFixture.Output(typeof(TicketPrinter.Program), output)));
            }
            finally
            {
                listener.Stop();
                printer.PrinterType = type;
            }
        }

        [Fact]
        public void DtaPrinterWhoseServiceIsNotReadyKeepsTheRequestWithItsStatus()
        {
            // Printer 1 as a DTA virtual printer whose partner contract is not configured: its
            // status (service address and login) is taken before any booking.
            GPrinter printer = GPrinter.GetPrinter(1);
            GPrinterType type = printer.PrinterType;
            string param = printer.Param;
            printer.PrinterType = GPrinterType.GetKnownPrinterType(GDeclaration.EPrinterType.EPTVirtualDTA);
            printer.Param = "URL,1,{1},http://127.0.0.1:1/GWSDTA.asmx";
            try
            {
                GRequest request = Queue("D-1", 1, "Adult");

                Assert.True(GTSKPrinting.GGTskPrinting.ServeNext(F.GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver));

                Assert.Equal(GDeclaration.ERequestStatus.Offline, Served(request).Status);
            }
            finally
            {
                printer.PrinterType = type;
                printer.Param = param;
            }
        }

        [Fact]
        public void PrinterNotListeningLeavesTheRequestUnprintedWithTheReason()
        {
            TcpListener closed = new TcpListener(IPAddress.Loopback, 0);
            closed.Start();
            int port = ((IPEndPoint)closed.LocalEndpoint).Port;
            closed.Stop();
            GPrinter.GetPrinter(1).Param = "127.0.0.1:" + port;
            GRequest request = Queue("R-2", 1, "Child");

            Assert.True(Serve());

            GRequest served = Served(request);
            Assert.Equal(GDeclaration.ERequestStatus.GDevStateNoConnection, served.Status);
            Assert.Equal((short)0, served.NumberOfPrinted);
            Assert.StartsWith("127.0.0.1:" + port, served.StatusText);
        }
    }
}
