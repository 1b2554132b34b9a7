// Stand-in for an Evolis card printer, which can't be had here. The Evolis SDK stand-in
// (stubs/Evolis) reaches a printer named "host:port" over TCP; this stand-in listens on that port
// (argument 1, default 9200) and answers the printer's ESC <command> CR text commands: serial
// number, firmware, type, insert/eject mode, contact station offset, contrast and intensity with
// their values, everything else with "OK".
// The black layer loaded with "Db;k;2;" (648 x 1016 dots, 1 bit per dot) is written as a PBM
// picture to a file (argument 2, default EvolisPrinter.pbm) when the card is printed.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace EvolisPrinter
{
    public static class Program
    {
        private const int Width = 648, Height = 1016;

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 9200;
            string output = args.Length > 1 ? args[1] : "EvolisPrinter.pbm";
            TcpListener listener = Listen(port, output);
            Console.WriteLine("Evolis printer on port {0}, cards to {1}", ((IPEndPoint)listener.LocalEndpoint).Port, output);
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

        private static void Serve(TcpClient client, string output)
        {
            byte[] layer = null;
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                try
                {
                    int b;
                    while ((b = stream.ReadByte()) >= 0)
                    {
                        if (b != 0x1B)
                            continue;
                        StringBuilder text = new StringBuilder();
                        while ((b = Next(stream)) != 0x0D)
                        {
                            text.Append((char)b);
                            if (text.ToString() == "Db;k;2;")
                            {
                                layer = new byte[Width * Height / 8];
                                for (int i = 0; i < layer.Length; i++)
                                    layer[i] = (byte)Next(stream);
                            }
                        }
                        string command = text.ToString();
                        if ((command == "Se" || command.StartsWith("Sp;", StringComparison.Ordinal)) && layer != null)
                        {
                            WriteCard(output, layer);
                            layer = null;
                        }
                        byte[] reply = Encoding.ASCII.GetBytes(Answer(command));
                        stream.Write(reply, 0, reply.Length);
                    }
                }
                catch (IOException)
                {
                }
            }
        }

        private static int Next(Stream stream)
        {
            int b = stream.ReadByte();
            if (b < 0)
                throw new EndOfStreamException();
            return b;
        }

        private static string Answer(string command)
        {
            switch (command)
            {
                case "Rsn": return "E4711";
                case "Rfv": return "0212";
                case "Rtp": return "Dualys3";
                case "Riem": return "1 0";
                case "Ros": return "1500";
            }
            if (command.StartsWith("Rc;", StringComparison.Ordinal) || command.StartsWith("Rl;", StringComparison.Ordinal))
                return "10";
            return "OK";
        }

        private static void WriteCard(string output, byte[] layer)
        {
            using (FileStream file = new FileStream(output, FileMode.Create, FileAccess.Write))
            {
                byte[] header = Encoding.ASCII.GetBytes(string.Format(CultureInfo.InvariantCulture, "P4\n{0} {1}\n", Width, Height));
                file.Write(header, 0, header.Length);
                file.Write(layer, 0, layer.Length);
            }
        }
    }
}
