// Stand-in for a card payment terminal on a serial port, which can't be had here. The terminal's
// port setting (Param) names a TCP port on this machine ("127.0.0.1:9220"); this stand-in listens
// there (argument 1, default 9220) and answers each line "DEBIT <amount>" with "OK", or with
// "REFUSED 16" (payment not possible) when the amount is above the card's limit (argument 2,
// default 1000). The message layout is the stand-in's own.
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace PaymentTerminal
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 9220;
            decimal limit = args.Length > 1 ? decimal.Parse(args[1], CultureInfo.InvariantCulture) : 1000m;
            TcpListener listener = Listen(port, limit);
            Console.WriteLine("Payment terminal on port {0}, card limit {1}", ((IPEndPoint)listener.LocalEndpoint).Port, limit);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Listens on the port (0 = any free one) and serves each connection on its own thread.</summary>
        public static TcpListener Listen(int port, decimal limit)
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Thread accept = new Thread(() =>
            {
                while (true)
                {
                    TcpClient client;
                    try { client = listener.AcceptTcpClient(); }
                    catch (SocketException) { return; }
                    catch (ObjectDisposedException) { return; }
                    new Thread(() => Serve(client, limit)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private static void Serve(TcpClient client, decimal limit)
        {
            using (client)
            using (StreamReader reader = new StreamReader(client.GetStream()))
            using (StreamWriter writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\n" })
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    string[] parts = line.Split(' ');
                    decimal amount;
                    if (parts.Length == 2 && parts[0] == "DEBIT" && decimal.TryParse(parts[1], NumberStyles.Number, CultureInfo.InvariantCulture, out amount))
                        writer.WriteLine(amount <= limit ? "OK" : "REFUSED 16");
                    else
                        writer.WriteLine("REFUSED 16");
                }
            }
        }
    }
}
