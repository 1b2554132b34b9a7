// Stand-in for a COx70 ticket coder on a serial port, which can't be had here. A coder whose
// port name is "host:port" is reached over TCP; this stand-in listens on that port (argument 1,
// default 9170) and answers as the coder does: ESC <text> CR printer commands (status, version,
// parameter and sensor queries answered with text ending in 0x00), bitmaps loaded with G and ESC Z
// (run-length data, 0x5B escapes), firmware after KL (boot mode: the bytes are counted and
// reported at the end of the connection), and the BLL4 chip unit's frames (US, four control chars, the
// command letter, hex data, checksum, EOT; each frame is acknowledged with a 'Q' frame). Each
// printed ticket is written as a PBM picture to a file (argument 2, default Cox70TxCoder.pbm).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Bll4StandIn;

namespace Cox70TxCoder
{
    public static class Program
    {
        private const byte ESC = 0x1B, CR = 0x0D, US = 0x1F, EOT = 0x04;

        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 9170;
            string output = args.Length > 1 ? args[1] : "Cox70TxCoder.pbm";
            TcpListener listener = Listen(port, output, new Bll4Module());
            Console.WriteLine("COx70 coder on port {0}, tickets to {1}", ((IPEndPoint)listener.LocalEndpoint).Port, output);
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
                    new Thread(() => new Session(client, output, module).Run()) { IsBackground = true }.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();
            return listener;
        }

        private class Logo
        {
            public int Row, Column, BytesPerLine, Lines;
            public byte[] Bits;
        }

        private class Session
        {
            private readonly TcpClient _client;
            private readonly string _output;
            private readonly Bll4Module _module;
            private NetworkStream _stream;
            private Logo _pending;
            // Bytes of firmware taken in boot mode (after KL); -1 outside it.
            private long _firmware = -1;
            private readonly List<Logo> _logos = new List<Logo>();

            public Session(TcpClient client, string output, Bll4Module module)
            {
                _client = client;
                _output = output;
                _module = module;
            }

            public void Run()
            {
                using (_client)
                using (_stream = _client.GetStream())
                {
                    try
                    {
                        int b;
                        while ((b = _stream.ReadByte()) >= 0)
                        {
                            if (b == ESC)
                            {
                                int next = Next();
                                if (next == 'Z')
                                    LoadBitmap();
                                else
                                    Command(((char)next) + ReadText());
                            }
                            else if (b == US)
                            {
                                Frame(ReadUntil(EOT));
                            }
                            else if (_firmware >= 0)
                                _firmware++;
                        }
                    }
                    catch (IOException)
                    {
                    }
                }
                if (_firmware >= 0)
                    Console.WriteLine("Firmware loaded: {0} bytes", _firmware);
            }

            private int Next()
            {
                int b = _stream.ReadByte();
                if (b < 0)
                    throw new EndOfStreamException();
                return b;
            }

            private byte[] ReadUntil(byte end)
            {
                List<byte> bytes = new List<byte>();
                int b;
                while ((b = Next()) != end)
                    bytes.Add((byte)b);
                return bytes.ToArray();
            }

            private string ReadText()
            {
                return Encoding.ASCII.GetString(ReadUntil(CR));
            }

            private void Reply(string text)
            {
                byte[] data = Encoding.ASCII.GetBytes(text + "\0");
                _stream.Write(data, 0, data.Length);
            }

            private void Command(string text)
            {
                string[] parts = text.Split(' ');
                switch (parts[0])
                {
                    case "KE":
                        Reply("   0 printer ok");
                        break;
                    case "KV":
                        switch (parts.Length > 1 ? parts[1] : "1")
                        {
                            case "0": Reply("SN 70-4711"); break;
                            case "2": Reply("BOOT 1.0.0 2019-05-02"); break;
                            case "3": Reply("LCA 2.1"); break;
                            default: Reply("TX 4.12.0 2020-03-17"); break;
                        }
                        break;
                    case "KA":
                        Reply(parts.Length > 1 && parts[1] == "4" ? "70 0 0 0 70" : parts.Length > 1 && parts[1] == "13" ? "1" : "100");
                        break;
                    case "KU":
                        Reply("2304 0");
                        break;
                    case "KP":
                        Reply(parts.Length > 1 ? "1604 1" : "1604 0 0");
                        break;
                    case "G":
                        _pending = new Logo();
                        _pending.Row = int.Parse(parts[1], CultureInfo.InvariantCulture);
                        _pending.Column = int.Parse(parts[2], CultureInfo.InvariantCulture);
                        _pending.BytesPerLine = int.Parse(parts[4], CultureInfo.InvariantCulture);
                        _pending.Lines = int.Parse(parts[5], CultureInfo.InvariantCulture);
                        break;
                    case "I":
                    case "IB":
                        WriteTicket();
                        break;
                    case "KL":
                        _firmware = 0;
                        break;
                }
            }

            /// <summary>The run-length data after ESC Z up to the unescaped CR, for the last G header.</summary>
            private void LoadBitmap()
            {
                List<byte> data = new List<byte>();
                int b;
                while ((b = Next()) != CR)
                    data.Add((byte)(b == 0x5B ? Next() : b));
                if (_pending == null)
                    return;
                byte[] bits = new byte[_pending.BytesPerLine * _pending.Lines];
                int count = 0;
                for (int i = 0; i < data.Count && count < bits.Length; )
                {
                    int header = data[i++];
                    if ((header & 0x80) != 0)
                    {
                        byte value = data[i++];
                        for (int n = header & 0x7F; n > 0 && count < bits.Length; n--)
                            bits[count++] = value;
                    }
                    else
                    {
                        for (int n = header; n > 0 && i < data.Count && count < bits.Length; n--)
                            bits[count++] = data[i++];
                    }
                }
                _pending.Bits = bits;
                _logos.Add(_pending);
                _pending = null;
            }

            /// <summary>Writes the loaded bitmaps as one PBM picture and starts a new ticket.</summary>
            private void WriteTicket()
            {
                int width = 8, height = 1;
                foreach (Logo logo in _logos)
                {
                    width = Math.Max(width, logo.Column + logo.BytesPerLine * 8);
                    height = Math.Max(height, logo.Row + logo.Lines);
                }
                int stride = (width + 7) / 8;
                byte[] picture = new byte[stride * height];
                foreach (Logo logo in _logos)
                    for (int y = 0; y < logo.Lines; y++)
                        for (int x = 0; x < logo.BytesPerLine * 8; x++)
                            if ((logo.Bits[y * logo.BytesPerLine + x / 8] & (0x80 >> (x % 8))) != 0)
                            {
                                int px = logo.Column + x, py = logo.Row + y;
                                picture[py * stride + px / 8] |= (byte)(0x80 >> (px % 8));
                            }
                using (FileStream file = new FileStream(_output, FileMode.Create, FileAccess.Write))
                {
                    byte[] header = Encoding.ASCII.GetBytes(string.Format(CultureInfo.InvariantCulture, "P4\n{0} {1}\n", width, height));
                    file.Write(header, 0, header.Length);
                    file.Write(picture, 0, picture.Length);
                }
                _logos.Clear();
            }

            /// <summary>One BLL4 frame: acknowledged unless it is an acknowledgement, then answered.</summary>
            private void Frame(byte[] frame)
            {
                if (frame.Length < 7)
                    return;
                byte[] message = new byte[(frame.Length - 7) / 2 + 1];
                message[0] = frame[4];
                for (int i = 1; i < message.Length; i++)
                    message[i] = byte.Parse(Encoding.ASCII.GetString(frame, 5 + (i - 1) * 2, 2), NumberStyles.HexNumber);
                if (message[0] == 'Q')
                    return;
                byte[] reply = _module.Handle(message);
                byte[] data = Concat(Encode(new byte[] { (byte)'Q' }), Encode(reply));
                _stream.Write(data, 0, data.Length);
            }

            private static byte[] Concat(byte[] a, byte[] b)
            {
                byte[] result = new byte[a.Length + b.Length];
                a.CopyTo(result, 0);
                b.CopyTo(result, a.Length);
                return result;
            }

            private static byte[] Encode(byte[] message)
            {
                StringBuilder text = new StringBuilder("0100");
                text.Append((char)message[0]);
                for (int i = 1; i < message.Length; i++)
                    text.Append(message[i].ToString("X2", CultureInfo.InvariantCulture));
                byte sum = 0;
                foreach (char c in text.ToString())
                    sum += (byte)c;
                text.Append(((byte)~sum).ToString("X2", CultureInfo.InvariantCulture));
                byte[] body = Encoding.ASCII.GetBytes(text.ToString());
                byte[] frame = new byte[body.Length + 2];
                frame[0] = US;
                body.CopyTo(frame, 1);
                frame[frame.Length - 1] = EOT;
                return frame;
            }
        }
    }
}
