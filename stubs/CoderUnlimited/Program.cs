// Stand-in for a Co460 coder (Coder Unlimited / Coder Basic) on USB, which can't be had here. A
// coder whose device serial number is "host:port" is reached over TCP; this stand-in listens on
// that port (argument 1, default 9210). Each message comes in one frame of the USB device
// protocol (US, hex, checksum, EOT) and is answered in one frame: the coder's commands (version,
// configuration, units, ticket positions, transport, bitmap, test patterns, coding) and the messages of its BLL4
// chip unit, whose chip is the stand-in's Bll4Module: while that chip is present, a ticket lies in
// the read position. Each coded ticket's imprint is written as a PBM picture to a file (argument 2,
// default CoderUnlimited.pbm); the barcodes sent for it are what its barcode reader then reads.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Bll4StandIn;

namespace CoderUnlimited
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 9210;
            string output = args.Length > 1 ? args[1] : "CoderUnlimited.pbm";
            TcpListener listener = Listen(port, output, new Bll4Module());
            Console.WriteLine("Co460 coder on port {0}, tickets to {1}", ((IPEndPoint)listener.LocalEndpoint).Port, output);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Listens on the port (0 = any free one) and serves each connection on its own thread.</summary>
        public static TcpListener Listen(int port, string output, Bll4Module module)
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
                    new Thread(() => new Coder(output, module).Serve(client)) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private class Coder
        {
            private readonly string _output;
            private readonly Bll4Module _module;
            private byte[] _configuration = new byte[6];
            private int _width;
            private readonly SortedDictionary<int, byte[]> _rows = new SortedDictionary<int, byte[]>();
            private readonly List<byte[]> _barcodes = new List<byte[]>();
            private List<byte[]> _ticketBarcodes = new List<byte[]>();

            public Coder(string output, Bll4Module module)
            {
                _output = output;
                _module = module;
            }

            public void Serve(TcpClient client)
            {
                using (client)
                using (NetworkStream stream = client.GetStream())
                {
                    try
                    {
                        byte[] message;
                        while ((message = HexFrame.Read(stream)) != null)
                        {
                            if (message.Length > 0)
                                HexFrame.Write(stream, Answer(message));
                        }
                    }
                    catch (IOException)
                    {
                    }
                }
            }

            private byte[] Answer(byte[] m)
            {
                byte code = m[0];
                switch (code)
                {
                    case 0x01: // version;date;serial number;board id;firmware type
                        return Reply(code, Encoding.ASCII.GetBytes("1.4.2;2021-06-01;460123;SD460;A"));
                    case 0x02: // sub device version
                        return Reply(code, Encoding.ASCII.GetBytes("BLL4 4.0.0"));
                    case 0x06:
                        return Reply(code, _configuration);
                    case 0x07:
                        _configuration = Slice(m, 1, 6);
                        return Reply(code);
                    case 0x0A: // inputs: none set
                        return Reply(code, new byte[] { 0 });
                    case 0x0C: // units: print head, internal antenna, barcode reader 1, tower 1; 200 x 200 dpi
                        return Reply(code, new byte[] { 0x00, 0x00, 0xC0, 0x24, 0x00, 200, 0x00, 200 });
                    case 0x0E: // slot, read position, fanfolds, park positions
                        return Reply(code, new byte[] { 0, (byte)(_module.ChipPresent ? 1 : 0), 0, 0, 0, 0 });
                    case 0x16: // read card data: the coded ticket's barcodes, no magnetic track
                        {
                            List<byte> data = new List<byte> { (byte)_ticketBarcodes.Count };
                            foreach (byte[] barcode in _ticketBarcodes)
                                data.AddRange(barcode);
                            data.Add(0);
                            return Reply(code, data.ToArray());
                        }
                    case 0x1D: // barcode data: type, direction, x, y, height, thickness, border, length, data
                        {
                            // kept as read back: type, side (2, the printed front), x, y, length, data
                            List<byte> barcode = new List<byte>(Slice(m, 1, 2));
                            barcode.Add(2);
                            barcode.AddRange(Slice(m, 4, 4));
                            barcode.AddRange(Slice(m, 12, m.Length - 12));
                            _barcodes.Add(barcode.ToArray());
                            return Reply(code);
                        }
                    case 0x19: // bitmap data: x, y, width, height, color, attributes, rows
                        {
                            int y = (m[3] << 8) | m[4], width = (m[5] << 8) | m[6], height = (m[7] << 8) | m[8];
                            int bytesPerLine = (width + 7) / 8;
                            _width = width;
                            for (int row = 0; row < height && 11 + (row + 1) * bytesPerLine <= m.Length; row++)
                                _rows[y + row] = Slice(m, 11 + row * bytesPerLine, bytesPerLine);
                            return Reply(code);
                        }
                    case 0x1C: // test pattern: 0 frame, 1 black, 2 grid (every 40 dots), on a 424 x 680 dot ticket
                        DrawTestPattern(m[1]);
                        return Reply(code);
                    case 0x18: // write card: code and print the ticket
                        WriteTicket();
                        return Reply(code);
                    case 0x03: case 0x04: case 0x05: case 0x08: case 0x09: case 0x0B: case 0x0D: case 0x0F: case 0x10: case 0x11: case 0x12:
                    case 0x13: case 0x14: case 0x15: case 0x17: case 0x1A: case 0x1B: case 0x1E:
                    case 0x20: case 0x21: case 0x25: case 0x26: case 0x27: case 0x28: case 0x29: case 0x2A:
                        return Reply(code);
                }
                return _module.Handle(m);
            }

            private static byte[] Slice(byte[] data, int start, int length)
            {
                byte[] result = new byte[length];
                Array.Copy(data, start, result, 0, Math.Min(length, data.Length - start));
                return result;
            }

            private static byte[] Reply(byte code, params byte[] data)
            {
                byte[] reply = new byte[data.Length + 1];
                reply[0] = code;
                data.CopyTo(reply, 1);
                return reply;
            }

            private void DrawTestPattern(byte pattern)
            {
                _width = 424;
                for (int y = 0; y < 680; y++)
                {
                    byte[] row = new byte[_width / 8];
                    for (int x = 0; x < _width; x++)
                    {
                        bool edge = x == 0 || y == 0 || x == _width - 1 || y == 679;
                        if (pattern == 1 || edge || (pattern == 2 && (x % 40 == 0 || y % 40 == 0)))
                            row[x / 8] |= (byte)(0x80 >> (x % 8));
                    }
                    _rows[y] = row;
                }
            }

            /// <summary>Writes the rows loaded since the last ticket as one PBM picture.</summary>
            private void WriteTicket()
            {
                int height = 1;
                foreach (int row in _rows.Keys)
                    height = Math.Max(height, row + 1);
                int bytesPerLine = Math.Max(1, (_width + 7) / 8);
                using (FileStream file = new FileStream(_output, FileMode.Create, FileAccess.Write))
                {
                    byte[] header = Encoding.ASCII.GetBytes(string.Format(CultureInfo.InvariantCulture, "P4\n{0} {1}\n", bytesPerLine * 8, height));
                    file.Write(header, 0, header.Length);
                    for (int y = 0; y < height; y++)
                    {
                        byte[] row;
                        if (!_rows.TryGetValue(y, out row))
                            row = new byte[bytesPerLine];
                        file.Write(row, 0, bytesPerLine);
                    }
                }
                _rows.Clear();
                _ticketBarcodes = new List<byte[]>(_barcodes);
                _barcodes.Clear();
            }
        }
    }
}
