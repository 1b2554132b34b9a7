// Stand-in for a ticket or receipt printer on a TCP port, which can't be had here. A printer whose
// Connection is "host:port" sends its jobs there; this stand-in listens on that port (argument 1,
// default 9100) and appends every byte it receives to a file (argument 2, default
// TicketPrinter.out), which then holds exactly what the printer would have printed. It answers the
// queries of the Fingerprint printers (lines ending in CR): status (?prstat), versions, print head
// test, the setup lines and files it has been sent, the "Ok" of verbose mode (sysvar(18)=10).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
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

        // What the printer keeps: its setup lines and the files loaded into its memory.
        private static readonly List<string> Setup = new List<string>();
        private static readonly List<string> Files = new List<string>();

        private static void Receive(TcpClient client, string output)
        {
            byte[] buffer = new byte[4096];
            StringBuilder line = new StringBuilder();
            bool verbose = false;
            long fileBytes = 0;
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
                        for (int i = 0; i < n; i++)
                        {
                            if (fileBytes > 0)
                                fileBytes--;
                            else if (buffer[i] != '\r')
                                line.Append((char)buffer[i]);
                            else
                            {
                                string command = line.ToString().Trim();
                                line.Length = 0;
                                Match load = Regex.Match(command, "^FILE& LOAD \"(.*)\",(\\d+)", RegexOptions.IgnoreCase);
                                if (load.Success)
                                {
                                    Files.Add(load.Groups[1].Value);
                                    fileBytes = long.Parse(load.Groups[2].Value);
                                }
                                if (command.StartsWith("sysvar(18)=", StringComparison.OrdinalIgnoreCase))
                                    verbose = command.Substring(11).Trim() != "0";
                                string answer = Answer(command);
                                if (answer != null)
                                    answer += "\r\n";
                                if (verbose)
                                    answer = (answer ?? "\r\n") + "Ok\r\n";
                                if (answer != null)
                                {
                                    byte[] reply = Encoding.ASCII.GetBytes(answer);
                                    stream.Write(reply, 0, reply.Length);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>The answer to a query, null for a command that has none.</summary>
        private static string Answer(string command)
        {
            string lower = command.ToLowerInvariant();
            if (lower.StartsWith("setup \""))
                Setup.Add(command.Substring(7).TrimEnd('"'));
            if (lower == "?prstat")
                return "0";
            Match version = Regex.Match(lower, "^\\?\\s*version\\$\\((\\d)\\)$");
            if (version.Success)
                return new[] { "TicketPrinter stand-in 1.0", "Fingerprint", "TCP" }[int.Parse(version.Groups[1].Value) % 3];
            if (Regex.IsMatch(lower, "^\\?\\s*functest\\$\\(\"head\"\\)$"))
                return "HEAD OK";
            if (lower.StartsWith("setup write"))
                return string.Join("\r\n", Setup.ToArray());
            if (lower == "files" || lower == "images")
                return string.Join(" ", Files.ToArray());
            return null;
        }
    }
}
