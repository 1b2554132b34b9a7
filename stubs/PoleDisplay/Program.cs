// Stand-in for a 2 x 20 customer pole display (KC350, Epson) on a serial port, which can't be had
// here. The display's port setting (Param) names a TCP port on this machine ("127.0.0.1:9200");
// this stand-in listens there (argument 1, default 9200) and appends every byte it receives to a
// file (argument 2, default PoleDisplay.out). Like a KC350 it answers the configuration query
// ESC 06 'S' with its 7-byte configuration (already in mode 350).
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace PoleDisplay
{
    public static class Program
    {
        private static readonly byte[] Configuration = { 27, 5, (byte)'S', 0x80, 0x90, 0x84, 0x85 };

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 9200;
            string output = args.Length > 1 ? args[1] : "PoleDisplay.out";
            TcpListener listener = Listen(port, output);
            Console.WriteLine("Pole display on port {0}, output {1}", ((IPEndPoint)listener.LocalEndpoint).Port, output);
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
                    new Thread(() => Serve(client, output)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private static int ReadOrEnd(NetworkStream stream, byte[] buffer)
        {
            try { return stream.Read(buffer, 0, buffer.Length); }
            catch (IOException) { return 0; }
        }

        private static void Serve(TcpClient client, string output)
        {
            byte[] buffer = new byte[256];
            byte[] last = new byte[3];
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                int n;
                // A connection that breaks (or a program that ends while its display is open) ends here.
                while ((n = ReadOrEnd(stream, buffer)) > 0)
                {
                    // Connections that overlap (a driver's query, then its display) write one at a time.
                    lock (typeof(Program))
                        using (FileStream file = new FileStream(output, FileMode.Append, FileAccess.Write))
                            file.Write(buffer, 0, n);
                    for (int i = 0; i < n; i++)
                    {
                        last[0] = last[1]; last[1] = last[2]; last[2] = buffer[i];
                        if (last[0] == 27 && last[1] == 6 && last[2] == (byte)'S')
                            stream.Write(Configuration, 0, Configuration.Length);
                    }
                }
            }
        }
    }
}
