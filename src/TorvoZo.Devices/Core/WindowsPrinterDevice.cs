using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Service object of a printer of the operating system: prints the ticket imprint on one page
    /// at its physical size, as the configuration says (border, printer and preview dialog).
    /// </summary>
    public class WindowsPrinterDeviceSO : DeviceSO, ITicketPrinter
    {
        private WindowsPrinter _theDevice;

        public WindowsPrinterDeviceSO(Communication comm)
        {
            _theDevice = new WindowsPrinter(comm);
        }

        protected override BaseDevice BaseDevice
        {
            get { return _theDevice; }
        }

        private WindowsPrinterConfig MyActiveConfig
        {
            get { return (WindowsPrinterConfig)ActiveConfig; }
        }

        public override bool IsValidDeviceComm(Communication comm)
        {
            return comm is WindowsPrinterCommunication;
        }

        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            DeviceCapabilities caps = new DeviceCapabilities();
            caps.Equipment = DeviceEquipment.PrintHead;
            caps.PrintingCaps = TicketPrinterCapabilities;
            return caps;
        }

        /// <summary>A ticket (54 x 86 mm) at the printer's resolution, at most PrintResolutionUpperLimit dpi.</summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities
        {
            get
            {
                int dpi = 300;
                WindowsPrinterConfig config = ActiveConfig as WindowsPrinterConfig;
                if (config != null && config.PrintResolutionUpperLimit > 0)
                    dpi = Math.Min(dpi, config.PrintResolutionUpperLimit);
                TicketPrinterCapabilities caps = new TicketPrinterCapabilities();
                caps.BitsPerPixel = 24;
                caps.HorizontalResolution = dpi;
                caps.VerticalResolution = dpi;
                caps.Width = (int)Math.Round(54f / 25.4f * dpi);
                caps.Height = (int)Math.Round(86f / 25.4f * dpi);
                return caps;
            }
        }

        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams)
        {
            if (imprint == null)
                throw new ArgumentNullException("imprint");
            WindowsPrinterConfig config = MyActiveConfig;
            Trace.Write("WindowsPrinterDeviceSO.PrintTicket() entered", TraceLevel.Call, "WindowsPrinter", "CDL");
            using (PrintDocument document = new PrintDocument())
            {
                document.PrinterSettings.PrinterName = _theDevice.WindowsPrinterName;
                document.PrintPage += delegate(object sender, PrintPageEventArgs e)
                {
                    // page units are 1/100 inch
                    RectangleF area = new RectangleF(e.MarginBounds.Left, e.MarginBounds.Top,
                        imprint.Width * 100f / imprint.HorizontalResolution, imprint.Height * 100f / imprint.VerticalResolution);
                    e.Graphics.DrawImage(imprint, area);
                    if (config.PrintTicketBorder)
                        e.Graphics.DrawRectangle(Pens.Black, area.X, area.Y, area.Width, area.Height);
                    e.HasMorePages = false;
                };
                if (config.ShowPrinterDialog)
                {
                    using (PrintDialog dialog = new PrintDialog())
                    {
                        dialog.Document = document;
                        if (dialog.ShowDialog() != DialogResult.OK)
                            throw new DeviceException(DeviceErrorCode.AbortedByUser);
                    }
                }
                if (config.ShowPrintPreviewDialog)
                {
                    using (PrintPreviewDialog preview = new PrintPreviewDialog())
                    {
                        preview.Document = document;
                        preview.Text = config.PrintPreviewDialogCaption;
                        preview.Size = config.PrintPreviewDialogSize;
                        preview.ShowDialog();
                    }
                }
                else
                {
                    document.Print();
                }
            }
            Trace.Write("WindowsPrinterDeviceSO.PrintTicket() finished", TraceLevel.Call, "WindowsPrinter", "CDL");
        }

        /// <summary>A printer of the operating system has no built-in test card.</summary>
        public void PrintTestCard(TicketTestCardParams printParams)
        {
            throw new NotSupportedException("a printer of the operating system has no test card");
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed && disposing && _theDevice != null)
                {
                    _theDevice.Dispose();
                    _theDevice = null;
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
    }

    /// <summary>Client device of a printer of the operating system.</summary>
    public class WindowsPrinterDevice : ClientDevice, ITicketPrinter
    {
        public WindowsPrinterDevice()
        {
        }

        public WindowsPrinterDevice(WindowsPrinterConfig config)
        {
            if (config == null)
                throw new ArgumentNullException("config");
            Configuration = config;
            Name = config.Name;
        }

        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
        {
            return new WindowsPrinterDeviceSO(primaryComm);
        }

        private WindowsPrinterDeviceSO SO
        {
            get { return (WindowsPrinterDeviceSO)DeviceSO; }
        }

        protected override DeviceConfig CreateDefaultConfig()
        {
            return new WindowsPrinterConfig();
        }

        public TicketPrinterCapabilities TicketPrinterCapabilities
        {
            get
            {
                this.CheckInitialized();
                return this.SO.TicketPrinterCapabilities;
            }
        }

        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams)
        {
            this.CheckClaimed();
            this.SO.PrintTicket(imprint, printParams);
        }

        public void PrintTestCard(TicketTestCardParams printParams)
        {
            this.CheckClaimed();
            this.SO.PrintTestCard(printParams);
        }
    }
}
