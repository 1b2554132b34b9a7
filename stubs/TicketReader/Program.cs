// Stand-in for a reader of the ticket reader family (SD805, KeyDetector.Gate, MobileReader.Gate)
// on a serial port or TCP, which can't be had here. A reader whose port is "host:port" (or whose
// TCP address is given) is reached over TCP; this stand-in listens on that port (argument 1,
// default 9180) as the product named by argument 2 (TRunlimd = SD805, default; TRwaldsk =
// KeyDetector.Gate; TRmobile = MobileReader.Gate). It speaks the SIO 450 simple protocol: each
// frame's payload starts with sender and receiver id, each message is acknowledged with 'Q'.
// The reader's own commands (version, status, lights, buzzer, inputs) and the messages of its
// BLL4 chip unit are answered; the chip in the field is the stand-in's Bll4Module, its chip id and
// serial number arguments 3 and 4 when given. A line "<chip id> <serial number>" typed on its console
// lays another card on the reader.
using System;
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Bll4StandIn;

namespace TicketReader
{
    public static class Program
    {
        private const byte Ack = 0x51;

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 9180;
            string product = args.Length > 1 ? args[1] : "TRunlimd";
            Bll4Module chip = new Bll4Module();
            if (args.Length > 3)
            {
                chip.ChipId = uint.Parse(args[2], CultureInfo.InvariantCulture);
                chip.SerialNumber = ulong.Parse(args[3], CultureInfo.InvariantCulture);
            }
            TcpListener listener = Listen(port, product, chip);
            Console.WriteLine("Ticket reader {0} on port {1}, chip {2}-{3}", product, ((IPEndPoint)listener.LocalEndpoint).Port, chip.ChipId, chip.SerialNumber);
            string line;
            while ((line = Console.ReadLine()) != null)
            {
                string[] card = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (card.Length != 2)
                    continue;
                chip.LayCard(uint.Parse(card[0], CultureInfo.InvariantCulture), ulong.Parse(card[1], CultureInfo.InvariantCulture));
                Console.WriteLine("Card {0}-{1} on the reader", chip.ChipId, chip.SerialNumber);
            }
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Listens on the port (0 = any free one) and serves each connection on its own thread.</summary>
        public static TcpListener Listen(int port, string product, Bll4Module module)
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
                    new Thread(() => Serve(client, product, module)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private static void Serve(TcpClient client, string product, Bll4Module module)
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
                        byte[] ids = new byte[] { frame[1], frame[0] };
                        byte[] message = new byte[frame.Length - 2];
                        Array.Copy(frame, 2, message, 0, message.Length);
                        HexFrame.Write(stream, ids, new byte[] { Ack });
                        HexFrame.Write(stream, ids, Answer(message, product, module));
                    }
                }
                catch (System.IO.IOException)
                {
                }
            }
        }

        private static byte[] Answer(byte[] message, string product, Bll4Module module)
        {
            switch (message[0])
            {
                case 10: // GetNewVersion: request, then product id, firmware type, version, hardware, firmware
                    return Reply(message[0], message.Length > 1 ? message[1] : (byte)1,
                        product.PadRight(8).Substring(0, 8) + (message.Length > 1 && message[1] == 2 ? "B" : "A") + "010300" + "0100" + "0300");
                case 83: // GetStatus
                    switch (message.Length > 1 ? message[1] : 0)
                    {
                        case 0: return Reply(message[0], "V1.3.0");
                        case 1: return Reply(message[0], "2020-03-17");
                        default: return Reply(message[0], product + " 1.3.0");
                    }
                case 86: // GetKeyboardInput: no key
                case 87: // GetInputPinStatus: no input set
                    return new byte[] { message[0], 0 };
                case 5: case 66: case 84: case 85: case 0x75: case 0xFE: case 0x13:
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

        private static byte[] Reply(byte command, byte request, string text)
        {
            byte[] reply = Reply(command, " " + text);
            reply[1] = request;
            return reply;
        }
    }
}
