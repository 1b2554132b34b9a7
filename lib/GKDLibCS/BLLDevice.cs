// The reader side of the library: BLLDevice reads and writes cards through a coding unit.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace GKDLibCS
{
    /// <summary>What an encoder needs to read a card and write its new layers.</summary>
    public interface IDataCarrierUpdater
    {
        RFDataCarrier ReadDataCarrier(ReadingUnit readingUnit, ReadFlags flags = ReadFlags.None);
        void UpdateDataCarrier(RFDataCarrier dataCarrier);
    }

    /// <summary>
    /// A coding unit. Each operation is one telegram to the unit and one answer: "OK ..." or
    /// "ERR code message". A card travels as "chip serial singleUse singleLayer layer...", each
    /// layer as "number,application,company,expiry(yyyyMMddHHmmss),singleUse,hexdata".
    /// </summary>
    public abstract class BLLDevice : IDataCarrierUpdater, IDisposable
    {
        protected abstract string Transceive(string telegram);

        /// <summary>The external antenna, or the coder's own.</summary>
        public static ReadingUnit MakeReadingUnit(bool external)
        {
            return external ? ReadingUnit.RFReader : ReadingUnit.Coder;
        }

        public RFDataCarrier ReadDataCarrier(ReadingUnit readingUnit, ReadFlags flags = ReadFlags.None)
        {
            var dc = new RFDataCarrier();
            dc.ActualReadingUnit = readingUnit;
            dc.Descriptor = ReadCard(readingUnit, flags, dc.Layers);
            return dc;
        }

        public Directory ReadDirectory(ReadingUnit readingUnit, ReadFlags flags = ReadFlags.None)
        {
            var layers = new List<RFLayer>();
            var dir = new Directory();
            dir.ActualReadingUnit = readingUnit;
            dir.Descriptor = ReadCard(readingUnit, flags, layers);
            foreach (var l in layers)
                dir.Entries.Add(new DirectoryEntry { LayerNumber = l.LayerNumber, ApplicationNumber = l.ApplicationNumber, CompanyNumber = l.CompanyNumber, ExpiryDate = l.ExpiryDate });
            return dir;
        }

        /// <summary>Reads the layer of an entry into the carrier; the card must still be the carrier's.</summary>
        public RFLayer ReadLayer(RFDataCarrier dataCarrier, DirectoryEntry entry)
        {
            var layers = new List<RFLayer>();
            var descr = ReadCard(dataCarrier.ActualReadingUnit, ReadFlags.None, layers);
            if (!descr.Equals(dataCarrier.Descriptor))
                throw new BLLException(BLLError.WrongDataCarrier, "Another data carrier is on the reader");
            var layer = layers.Find(l => l.LayerNumber == entry.LayerNumber);
            if (layer == null)
                throw new BLLException(BLLError.ReaderInvalidCard, "Layer " + entry.LayerNumber + " not found");
            dataCarrier.Layers.Add(layer);
            return layer;
        }

        /// <summary>Writes every layer of the carrier; new layers (number 0) get the number the unit gives.</summary>
        public void UpdateDataCarrier(RFDataCarrier dataCarrier)
        {
            var sb = new StringBuilder("WRITE " + CardId(dataCarrier.Descriptor));
            foreach (var l in dataCarrier.Layers)
                sb.Append(' ').Append(FormatLayer(l));
            var answer = Call(sb.ToString());
            for (int i = 0; i < answer.Length && i < dataCarrier.Layers.Count; i++)
                dataCarrier.Layers[i].LayerNumber = int.Parse(answer[i], CultureInfo.InvariantCulture);
        }

        public void DeleteAllLayers(Directory directory)
        {
            Call("DELETEALL " + CardId(directory.Descriptor));
            directory.Entries.Clear();
        }

        public void DeleteDirectoryEntry(DirectoryEntry entry)
        {
            Call("DELETE " + entry.LayerNumber.ToString(CultureInfo.InvariantCulture));
        }

        public void EnableChips()
        {
            Call("ENABLE");
        }

        public void SendAllAuthorizations()
        {
            Call("AUTH");
        }

        public string SendAsciiTelegram(string telegram)
        {
            return string.Join(" ", Call("TELEGRAM " + telegram));
        }

        public string GetKDVersion(KDVersionEnum version)
        {
            return string.Join(" ", Call("VERSION " + ((int)version).ToString(CultureInfo.InvariantCulture)));
        }

        /// <summary>The unit's own number: telegram "ID", answer "OK number".</summary>
        public UInt32 GetKeyDetectorID()
        {
            return UInt32.Parse(Call("ID")[0], CultureInfo.InvariantCulture);
        }

        public virtual void Dispose()
        {
        }

        private RFDataCarrierDescriptor ReadCard(ReadingUnit readingUnit, ReadFlags flags, List<RFLayer> layers)
        {
            var f = Call("READ " + ((int)readingUnit).ToString(CultureInfo.InvariantCulture) + " " + ((int)flags).ToString(CultureInfo.InvariantCulture));
            var descr = new RFDataCarrierDescriptor
            {
                ChipId = int.Parse(f[0], CultureInfo.InvariantCulture),
                SerialNumber = ulong.Parse(f[1], CultureInfo.InvariantCulture),
                IsSingleUse = f[2] == "1",
                IsSingleLayer = f[3] == "1"
            };
            for (int i = 4; i < f.Length; i++)
                layers.Add(ParseLayer(f[i]));
            return descr;
        }

        private static string CardId(RFDataCarrierDescriptor d)
        {
            return d.ChipId.ToString(CultureInfo.InvariantCulture) + " " + d.SerialNumber.ToString(CultureInfo.InvariantCulture);
        }

        private static string FormatLayer(RFLayer l)
        {
            return string.Join(",", l.LayerNumber.ToString(CultureInfo.InvariantCulture), l.ApplicationNumber.ToString(CultureInfo.InvariantCulture),
                l.CompanyNumber.ToString(CultureInfo.InvariantCulture), l.ExpiryDate.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture),
                l.IsSingleUse ? "1" : "0", BitConverter.ToString(l.Data).Replace("-", ""));
        }

        private static RFLayer ParseLayer(string s)
        {
            var p = s.Split(',');
            var data = new byte[p[5].Length / 2];
            for (int i = 0; i < data.Length; i++)
                data[i] = byte.Parse(p[5].Substring(2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return new RFLayer
            {
                LayerNumber = int.Parse(p[0], CultureInfo.InvariantCulture),
                ApplicationNumber = int.Parse(p[1], CultureInfo.InvariantCulture),
                CompanyNumber = int.Parse(p[2], CultureInfo.InvariantCulture),
                ExpiryDate = DateTime.ParseExact(p[3], "yyyyMMddHHmmss", CultureInfo.InvariantCulture),
                IsSingleUse = p[4] == "1",
                Data = data
            };
        }

        /// <summary>Sends a telegram; returns the fields after "OK", throws the unit's error otherwise.</summary>
        private string[] Call(string telegram)
        {
            var answer = Transceive(telegram) ?? "";
            var f = answer.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (f.Length > 0 && f[0] == "OK")
            {
                var rest = new string[f.Length - 1];
                Array.Copy(f, 1, rest, 0, rest.Length);
                return rest;
            }
            if (f.Length > 1 && f[0] == "ERR")
            {
                var message = f.Length > 2 ? string.Join(" ", f, 2, f.Length - 2) : "";
                throw new BLLException((BLLError)int.Parse(f[1], CultureInfo.InvariantCulture), message);
            }
            throw new BLLException(BLLError.ReaderNotConnected, "No answer from the reader");
        }
    }

    /// <summary>
    /// A KeyDetector coding unit on a serial port. The port is reached as a TCP line link: the
    /// [Reader] Host and BasePort of G7PATH/Ini/GKDLibCS.ini, the port number added to BasePort.
    /// </summary>
    public class BLLKDLib : BLLDevice
    {
        private readonly KDLibPort _port;
        private readonly int _baudRate;
        private TcpClient _client;
        private StreamReader _reader;
        private StreamWriter _writer;

        public BLLKDLib(KDLibPort port, int baudRate)
        {
            _port = port;
            _baudRate = baudRate;
        }

        public void Connect()
        {
            if (_client != null)
                throw new BLLException(BLLError.AlreadyInitialized, "Already connected");
            string host;
            int basePort;
            ReadLinkSettings(out host, out basePort);
            try
            {
                _client = new TcpClient(host, basePort + (int)_port);
            }
            catch (SocketException ex)
            {
                _client = null;
                throw new BLLException(BLLError.ReaderNotConnected, _port + ": " + ex.Message);
            }
            var stream = _client.GetStream();
            _reader = new StreamReader(stream, Encoding.ASCII);
            _writer = new StreamWriter(stream, Encoding.ASCII) { AutoFlush = true, NewLine = "\n" };
        }

        protected override string Transceive(string telegram)
        {
            if (_client == null)
                throw new BLLException(BLLError.ReaderNotConnected, _port + " not connected");
            _writer.WriteLine(telegram);
            return _reader.ReadLine();
        }

        public override void Dispose()
        {
            if (_client != null)
                _client.Close();
            _client = null;
        }

        public override string ToString()
        {
            return "KD " + _port + " @" + _baudRate;
        }

        private static void ReadLinkSettings(out string host, out int basePort)
        {
            host = "127.0.0.1";
            basePort = 5300;
            var path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("G7PATH") ?? ".", "Ini"), "GKDLibCS.ini");
            if (!File.Exists(path))
                return;
            foreach (var line in File.ReadAllLines(path))
            {
                var i = line.IndexOf('=');
                if (i < 0) continue;
                var key = line.Substring(0, i).Trim();
                var value = line.Substring(i + 1).Trim();
                if (key == "Host") host = value;
                else if (key == "BasePort") basePort = int.Parse(value, CultureInfo.InvariantCulture);
            }
        }
    }
}
