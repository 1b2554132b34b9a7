// Stand-in for a ticket or receipt printer on a TCP port, which can't be had here. A printer whose
// Connection is "host:port" sends its jobs there; this stand-in listens on that port (argument 1,
// default 9100) and appends every byte it receives to a file (argument 2, default
// TicketPrinter.out), which then holds exactly what the printer would have printed.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace TicketPrinter
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 9100;
            string output = args.Length > 1 ? args[1] : "TicketPrinter.out";
            TcpListener listener = Listen(port, output);
            Console.WriteLine("Ticket printer on port {0}, output {1}", ((IPEndPoint)listener.LocalEndpoint).Port, output);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Listens on the port (0 = any free one) and serves each connection on its own thread.</summary>
        public static TcpListener Listen(int port, string output)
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
                    new Thread(() => Receive(client, output)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private static void Receive(TcpClient client, string output)
        {
            byte[] buffer = new byte[4096];
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                int n;
                while ((n = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    lock (typeof(Program))
                    {
                        using (FileStream file = new FileStream(output, FileMode.Append, FileAccess.Write))
                            file.Write(buffer, 0, n);
                    }
                }
            }
        }
    }
}
