// Stand-in for the Concert payment-terminal plug-in (Torvozo.ConcertPaymentTerminal.dll), the
// built-in terminal of GDevice, which can't be had here. Its communication channel names the
// terminal's TCP port on this machine ("127.0.0.1:9220", the PaymentTerminal stand-in); a debit
// is the line "DEBIT <amount>", answered "OK" or "REFUSED <rejection code>".
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using TorvoZo.ElectronicPayment;

namespace Torvozo.ConcertPaymentTerminal
{
    public class ConcertTerminal : ITerminal
    {
        // The terminal is not connected.
        private const int TerminalNotConnected = 12;

        private string host;
        private int port;
        private TcpClient client;

        public event EventHandler<TraceEventArgs> Trace;

        public bool BeginInstall(TerminalConfiguration configuration)
        {
            string[] parts = (configuration.CommunicationChannel ?? "").Split(':');
            if (parts.Length != 2 || !int.TryParse(parts[1], out port)) return false;
            host = parts[0];
            return true;
        }

        public void EndInstall()
        {
        }

        public TransactionResult Debit(TransactionData transaction)
        {
            try
            {
                using (client = new TcpClient(host, port))
                using (StreamReader reader = new StreamReader(client.GetStream()))
                using (StreamWriter writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\n" })
                {
                    writer.WriteLine("DEBIT " + transaction.Amount.ToString(CultureInfo.InvariantCulture));
                    string answer = reader.ReadLine() ?? "";
                    OnTrace(TraceLevel.Info, "DEBIT " + transaction.Amount.ToString(CultureInfo.InvariantCulture) + ": " + answer);
                    if (answer == "OK") return new TransactionDoneResult();
                    int code;
                    return new TransactionFailedResult(answer.StartsWith("REFUSED ") && int.TryParse(answer.Substring(8), out code) ? code : TerminalNotConnected);
                }
            }
            catch (Exception ex) when (ex is SocketException || ex is IOException || ex is ObjectDisposedException)
            {
                OnTrace(TraceLevel.Error, ex.Message);
                return new TransactionFailedResult(TerminalNotConnected);
            }
            finally
            {
                client = null;
            }
        }

        /// <summary>Breaks off a debit under way: its connection is closed.</summary>
        public void Cancel()
        {
            TcpClient current = client;
            if (current != null) current.Close();
        }

        private void OnTrace(TraceLevel level, string message)
        {
            Trace?.Invoke(this, new TraceEventArgs(level, message));
        }
    }
}
