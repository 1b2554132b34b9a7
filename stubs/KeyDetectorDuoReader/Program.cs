// Stand-in for a KeyDetector DUO desk reader/writer on a serial port, which can't be had here. A
// reader whose port name is "host:port" is reached over TCP; this stand-in listens on that port
// (argument 1, default 9190). It speaks the KeyDetector protocol: each frame's payload is the
// address 0x01, a 0x00 and the message; each message is acknowledged with 'Q'. The reader's own
// commands (status, buzzer, light, output port, inputs, boot) and the messages of its BLL4 chip
// unit are answered; the chip on the reader is the stand-in's Bll4Module.
using System;
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Bll4StandIn;

namespace KeyDetectorDuoReader
{
    public static class Program
    {
        private const byte Ack = 0x51;
        private static readonly byte[] Header = new byte[] { 0x01, 0x00 };

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 9190;
            TcpListener listener = Listen(port, new Bll4Module());
            Console.WriteLine("KeyDetector DUO on port {0}", ((IPEndPoint)listener.LocalEndpoint).Port);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Listens on the port (0 = any free one) and serves each connection on its own thread.</summary>
        public static TcpListener Listen(int port, Bll4Module module)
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
                    new Thread(() => Serve(client, module)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private static void Serve(TcpClient client, Bll4Module module)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                try
                {
                    byte[] frame;
                    while ((frame = HexFrame.Read(stream)) != null)
                    {
                        if (frame.Length < 3 || frame[2] == Ack)
                            continue;
                        byte[] message = new byte[frame.Length - 2];
                        Array.Copy(frame, 2, message, 0, message.Length);
                        HexFrame.Write(stream, Header, new byte[] { Ack });
                        HexFrame.Write(stream, Header, Answer(message, module));
                    }
                }
                catch (System.IO.IOException)
                {
                }
            }
        }

        private static byte[] Answer(byte[] message, Bll4Module module)
        {
            switch ((char)message[0])
            {
                case 'S': // status: program version, change date, full program version
                    switch (message.Length > 1 ? message[1] : 0)
                    {
                        case 0: return Reply(message[0], "V2.1.0");
                        case 1: return Reply(message[0], "2019-11-05");
                        default: return Reply(message[0], "VKM KDDuo 2.1.0 A70");
                    }
                case 'W': // input ports: none set
                    return new byte[] { message[0], 0 };
                case 'B': case 'T': case 'U': case 'a':
                    return new byte[] { message[0] };
            }
            return module.Handle(message);
        }

        private static byte[] Reply(byte command, string text)
        {
            byte[] data = Encoding.ASCII.GetBytes(text);
            byte[] reply = new byte[data.Length + 1];
            reply[0] = command;
            data.CopyTo(reply, 1);
            return reply;
        }
    }
}
