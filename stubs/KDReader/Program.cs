// Stand-in for a key-card coding unit (KeyDetector / coder) on a serial port, which cannot be had
// here. GKDLibCS.BLLKDLib reaches port n at [Reader] BasePort + n of G7PATH/Ini/GKDLibCS.ini; this
// stand-in listens there (argument: port number, default 0 = COM1) with one card on its antenna,
// [Card] ChipId and Serial of G7PATH/Ini/KDReader.ini, and keeps the card's layers in memory. Its
// unit number ([Unit] Id of KDReader.ini) is its listening port unless set. A line "<chip id> <serial>" on
// its console lays another card on it; each card keeps its layers.
// Telegrams are lines answered by "OK ..." or "ERR code message" (see GKDLibCS.BLLDevice).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace KDReader
{
    public class Program
    {
        private static string _card;
        private static string _unitId;
        private static readonly Dictionary<string, SortedDictionary<int, string>> _cards = new Dictionary<string, SortedDictionary<int, string>>();

        private static SortedDictionary<int, string> _layers
        {
            get
            {
                if (!_cards.ContainsKey(_card)) _cards[_card] = new SortedDictionary<int, string>();
                return _cards[_card];
            }
        }

        public static int Main(string[] args)
        {
            var ini = Read("GKDLibCS.ini");
            var card = Read("KDReader.ini");
            _card = Get(card, "ChipId", "12") + " " + Get(card, "Serial", "34567");
            int port = int.Parse(Get(ini, "BasePort", "5300"), CultureInfo.InvariantCulture) + (args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 0);
            _unitId = Get(card, "Id", port.ToString(CultureInfo.InvariantCulture));
            var listener = new TcpListener(IPAddress.Parse(Get(ini, "Host", "127.0.0.1")), port);
            listener.Start();
            Console.WriteLine("Key-card reader stand-in on port " + port + ", card " + _card);
            new System.Threading.Thread(() =>
            {
                string typed;
                while ((typed = Console.ReadLine()) != null)
                {
                    var c = typed.Trim().Split(' ');
                    if (c.Length != 2) continue;
                    lock (_cards) _card = c[0] + " " + c[1];
                    Console.WriteLine("Card " + _card + " on the reader");
                }
            }) { IsBackground = true }.Start();
            while (true)
            {
                using (var client = listener.AcceptTcpClient())
                {
                    var stream = client.GetStream();
                    var reader = new StreamReader(stream, Encoding.ASCII);
                    var writer = new StreamWriter(stream, Encoding.ASCII) { AutoFlush = true, NewLine = "\n" };
                    string line;
                    try
                    {
                        while ((line = reader.ReadLine()) != null)
                        {
                            string answer;
                            lock (_cards) answer = Answer(line.Split(' '));
                            writer.WriteLine(answer);
                        }
                    }
                    catch (IOException) { }
                }
            }
        }

        private static string Answer(string[] t)
        {
            switch (t[0])
            {
                case "READ":
                    return "OK " + _card + " 0 0" + (_layers.Count > 0 ? " " + string.Join(" ", _layers.Values) : "");
                case "WRITE":
                    if (t[1] + " " + t[2] != _card) return "ERR 8 Another data carrier is on the reader";
                    var numbers = new List<string>();
                    for (int i = 3; i < t.Length; i++)
                    {
                        var f = t[i].Split(',');
                        int n = int.Parse(f[0], CultureInfo.InvariantCulture);
                        if (n == 0) n = _layers.Count == 0 ? 1 : new List<int>(_layers.Keys)[_layers.Count - 1] + 1;
                        f[0] = n.ToString(CultureInfo.InvariantCulture);
                        _layers[n] = string.Join(",", f);
                        numbers.Add(f[0]);
                    }
                    return ("OK " + string.Join(" ", numbers)).Trim();
                case "DELETEALL":
                    if (t[1] + " " + t[2] != _card) return "ERR 8 Another data carrier is on the reader";
                    _layers.Clear();
                    return "OK";
                case "DELETE":
                    return _layers.Remove(int.Parse(t[1], CultureInfo.InvariantCulture)) ? "OK" : "ERR 6 No such layer";
                case "ID":
                    return "OK " + _unitId;
                case "VERSION":
                    return "OK stand-in-1.0";
                case "ENABLE":
                case "AUTH":
                case "TELEGRAM":
                    return "OK";
                default:
                    return "ERR 4 Unknown telegram";
            }
        }

        private static Dictionary<string, string> Read(string name)
        {
            var s = new Dictionary<string, string>();
            var path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("G7PATH") ?? ".", "Ini"), name);
            if (File.Exists(path))
                foreach (var line in File.ReadAllLines(path))
                {
                    var i = line.IndexOf('=');
                    if (i > 0) s[line.Substring(0, i).Trim()] = line.Substring(i + 1).Trim();
                }
            return s;
        }

        private static string Get(Dictionary<string, string> s, string key, string def)
        {
            string v;
            return s.TryGetValue(key, out v) ? v : def;
        }
    }
}
