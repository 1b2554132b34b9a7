// Stand-in for a fiscal printer, the fiscal device driver that GDevice (GFiscalDevice) loads
// through g7/FiscalDevice/TorvoZo.FiscalDevice.xml; no fiscal printer can be had here. It takes a
// receipt as a fiscal printer does (open, lines, payments, close; a call out of that order, or a
// receipt whose payments are short of its total, is refused and reported as the device's error)
// and writes each receipt it closes, and each end of day, to its journal
// <GPath>/FiscalDevice/Journal.txt, which is also where it reads its receipt numbers and the
// day's totals back from. Its service dialog shows the day's receipts; at the administrator
// level it also closes the day.
using System;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using SelraLia;
using TorvoZo.FiscalDevices;

namespace FiscalPrinter
{
    public class FiscalPrinter : IFiscalDevice
    {
        public event EventHandler<TraceEventArgs> Trace;
        public event EventHandler DeviceStateChanged;
        public event EventHandler<ErrorClearedEventArgs> ErrorCleared;
        public event EventHandler<ErrorOccurredEventArgs> ErrorOccurred;
        public event EventHandler<IrregularityDetectedEventArgs> IrregularityDetected;
        public event EventHandler<JournalizeEventArgs> Journalize;

        private const string ReceiptStart = "Receipt ";
        private const string TotalStart = "Total ";
        private const string EndOfDayStart = "End of day ";

        // The receipt being made (null when none is open), its total and what is paid on it.
        private StringBuilder _receipt;
        private decimal _total;
        private decimal _paid;

        public static string JournalPath
        {
            get { return Path.Combine(GG7.GetGPath(), "FiscalDevice", "Journal.txt"); }
        }

        private static string Amount(decimal amount)
        {
            return amount.ToString("0.00", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The journal since the last end of day, with the number of the last receipt ever
        /// written and the day's receipts and total.
        /// </summary>
        private static string ReadDay(out int lastNumber, out int receipts, out decimal total)
        {
            lastNumber = 0;
            receipts = 0;
            total = 0;
            var day = new StringBuilder();
            if (!File.Exists(JournalPath))
            {
                return "";
            }
            foreach (string line in File.ReadAllLines(JournalPath))
            {
                day.AppendLine(line);
                if (line.StartsWith(ReceiptStart))
                {
                    lastNumber = int.Parse(line.Substring(ReceiptStart.Length).Split(' ')[0]);
                    receipts++;
                }
                else if (line.StartsWith(TotalStart))
                {
                    total += decimal.Parse(line.Substring(TotalStart.Length), CultureInfo.InvariantCulture);
                }
                else if (line.StartsWith(EndOfDayStart))
                {
                    day.Clear();
                    receipts = 0;
                    total = 0;
                }
            }
            return day.ToString();
        }

        private void Write(string text)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(JournalPath));
            File.AppendAllText(JournalPath, text);
            if (Journalize != null) Journalize(this, new JournalizeEventArgs(text));
        }

        private MethodResult Done(string call)
        {
            if (Trace != null) Trace(this, new TraceEventArgs(TraceLevel.Verbose, call));
            return new MethodResult(true);
        }

        private MethodResult Refuse(string call, string reason)
        {
            if (Trace != null) Trace(this, new TraceEventArgs(TraceLevel.Error, call + ": " + reason));
            if (ErrorOccurred != null) ErrorOccurred(this, new ErrorOccurredEventArgs(call + ": " + reason));
            return new MethodResult(false);
        }

        public MethodResult OpenTransaction(TransactionData data)
        {
            if (_receipt != null) return Refuse("OpenTransaction", "a receipt is open");
            int lastNumber, receipts;
            decimal total;
            ReadDay(out lastNumber, out receipts, out total);
            _receipt = new StringBuilder();
            _receipt.AppendLine(ReceiptStart + (lastNumber + 1) + " " + data.Date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) +
                " reference " + data.Reference + (string.IsNullOrEmpty(data.Voucher) ? "" : " voucher " + data.Voucher) + (data.IsDuplicate ? " DUPLICATE" : ""));
            if (data.Contact != null)
            {
                _receipt.AppendLine("  Customer " + string.Join(", ", new[] { data.Contact.Name, data.Contact.Address1, data.Contact.Address2, data.Contact.PostCode + " " + data.Contact.Town, data.Contact.Country, data.Contact.TaxNumber }));
            }
            _total = 0;
            _paid = 0;
            if (DeviceStateChanged != null) DeviceStateChanged(this, EventArgs.Empty);
            return Done("OpenTransaction");
        }

        public MethodResult AddItem(SkiItem item)
        {
            if (_receipt == null) return Refuse("AddItem", "no receipt is open");
            _receipt.AppendLine("  " + item.Code + " " + item.Label + " " + item.CustomInformation.Length + " x " + Amount(item.UnitPrice) + " = " + Amount(item.Amount) +
                (string.IsNullOrEmpty(item.TaxId) ? "" : " tax " + item.TaxId));
            if (item.Discount != null && item.Discount.Amount != 0)
            {
                _receipt.AppendLine("    " + item.Discount.Label + " " + Amount(-item.Discount.Amount));
            }
            foreach (string information in item.CustomInformation)
            {
                if (!string.IsNullOrEmpty(information)) _receipt.AppendLine("    " + information);
            }
            _total += item.Amount - (item.Discount != null ? item.Discount.Amount : 0);
            return Done("AddItem");
        }

        public MethodResult AddPayment(Payment payment)
        {
            if (_receipt == null) return Refuse("AddPayment", "no receipt is open");
            _receipt.AppendLine("  Payment " + payment.Label + " (" + payment.Type + ") " + Amount(payment.Amount) +
                (payment.ForeignAmount != null ? " = " + Amount(payment.ForeignAmount.Amount) + " " + payment.ForeignAmount.IsoCode : "") +
                (payment.Change != 0 ? " change " + Amount(payment.Change) : ""));
            _paid += payment.Amount - payment.Change;
            return Done("AddPayment");
        }

        public MethodResult CloseTransaction()
        {
            if (_receipt == null) return Refuse("CloseTransaction", "no receipt is open");
            if (_paid < _total) return Refuse("CloseTransaction", "paid " + Amount(_paid) + " of " + Amount(_total));
            _receipt.AppendLine(TotalStart + Amount(_total));
            Write(_receipt.ToString());
            _receipt = null;
            if (DeviceStateChanged != null) DeviceStateChanged(this, EventArgs.Empty);
            return Done("CloseTransaction");
        }

        public MethodResult EndOfDay()
        {
            if (_receipt != null) return Refuse("EndOfDay", "a receipt is open");
            int lastNumber, receipts;
            decimal total;
            ReadDay(out lastNumber, out receipts, out total);
            Write(EndOfDayStart + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + ": " + receipts + " receipts, total " + Amount(total) + Environment.NewLine);
            return Done("EndOfDay");
        }

        public void StartServiceDialog(IntPtr owner, ServiceLevel level)
        {
            using (var dialog = new Form())
            {
                var journal = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9) };
                var state = new Label { Dock = DockStyle.Top, Height = 40 };
                var endOfDay = new Button { Text = "End of day", Enabled = level == ServiceLevel.Administrator, Dock = DockStyle.Bottom };
                var close = new Button { Text = "Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                Action show = () =>
                {
                    int lastNumber, receipts;
                    decimal total;
                    journal.Text = ReadDay(out lastNumber, out receipts, out total);
                    state.Text = (_receipt != null ? "Receipt open. " : "") + "Today: " + receipts + " receipts, total " + Amount(total) + Environment.NewLine + JournalPath;
                };
                endOfDay.Click += (sender, e) => { EndOfDay(); show(); };
                dialog.Text = "Fiscal printer (" + level + ")";
                dialog.ClientSize = new System.Drawing.Size(560, 420);
                dialog.StartPosition = FormStartPosition.CenterParent;
                dialog.CancelButton = close;
                dialog.Controls.AddRange(new Control[] { journal, state, endOfDay, close });
                dialog.ActiveControl = close;
                show();
                dialog.ShowDialog(Control.FromHandle(owner));
            }
        }

        /// <summary>
        /// A receipt still open is dropped, as a printer switched off drops it.
        /// </summary>
        public void Dispose()
        {
            _receipt = null;
        }
    }
}
