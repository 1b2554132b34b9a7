// The Co460 coders (Coder Unlimited): the coder device of TorvoZo.Devices, reached over USB, and
// its chip unit seen as a BLLDevice.
using System;
using System.Collections.Generic;
using BitArray = System.Collections.BitArray;
using System.Globalization;
using System.IO;
using System.Text;
using TorvoZo.Communications;
using TorvoZo.Devices;

namespace GKDLibCS
{
    /// <summary>
    /// Opens the Coder Unlimited with the configuration of its driver, at the device serial number
    /// of [Co460] DeviceSerialNumber in G7PATH/Ini/GKDLibCS.ini ("host:port" for a stand-in).
    /// </summary>
    public class Co460Device
    {
        public Co460 co460;

        public void ConnectCo460()
        {
            var config = new CoderUnlimitedConfig();
            config.DeviceSerialNumber = ReadSerialNumber();
            co460 = new Co460(CommunicationFactory.CreateCommunicationStack(config.CommConfigs));
            co460.Connect();
        }

        private static string ReadSerialNumber()
        {
            var path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("G7PATH") ?? ".", "Ini"), "GKDLibCS.ini");
            var section = "";
            if (File.Exists(path))
                foreach (var line in File.ReadAllLines(path))
                {
                    var t = line.Trim();
                    if (t.StartsWith("[")) section = t;
                    else if (section == "[Co460]" && t.StartsWith("DeviceSerialNumber="))
                        return t.Substring("DeviceSerialNumber=".Length).Trim();
                }
            return "";
        }
    }

    /// <summary>
    /// The chip unit of a Co460: its BLL4 module. Each telegram of BLLDevice becomes the module's
    /// messages; a layer keeps its expiry and single-use flag as the fixed bits of its BLL4 layer
    /// ("yyyyMMddHHmmss" then "0" or "1") and its data as the variable bits.
    /// </summary>
    public class BLLCo460 : BLLDevice
    {
        private const string ExpiryFormat = "yyyyMMddHHmmss";
        private readonly Co460 _co460;
        private Bll4.Directory _directory;

        public BLLCo460(Co460 co460)
        {
            _co460 = co460;
        }

        public Co460 Co460
        {
            get { return _co460; }
        }

        protected override string Transceive(string telegram)
        {
            var t = telegram.Split(' ');
            try
            {
                switch (t[0])
                {
                    case "READ":
                        return Read((ReadingUnit)int.Parse(t[1], CultureInfo.InvariantCulture));
                    case "WRITE":
                        return Write(t);
                    case "DELETEALL":
                        var directory = CurrentCard(t[1], t[2]);
                        foreach (var entry in directory.DirectoryEntries)
                            _co460.Bll4Device.DeleteLayer(directory, entry.LayerNumber);
                        return "OK";
                    case "DELETE":
                        _co460.Bll4Device.DeleteLayer(_directory ?? _co460.Bll4Device.ReadDirectory(Bll4.ReadUnit.InternalAntenna, Bll4.ReadFlags.None), int.Parse(t[1], CultureInfo.InvariantCulture));
                        return "OK";
                    case "ENABLE":
                        _co460.InitBll4();
                        return "OK";
                    case "ID":
                        return "OK " + _co460.Bll4Device.GetId().ToString(CultureInfo.InvariantCulture);
                    default:
                        return "ERR " + (int)BLLError.InvalidSetParameter + " " + t[0] + " is no telegram of the Co460 chip unit";
                }
            }
            catch (Bll4DeviceException ex)
            {
                // A read error is no chip on the antenna when reading, another chip when writing.
                var error = ex.Bll4ErrorCode != Bll4ErrorCode.ReadError ? BLLError.ReaderInvalidCard : t[0] == "READ" ? BLLError.NoRFDataCarrierFound : BLLError.WrongDataCarrier;
                return "ERR " + (int)error + " " + ex.Message;
            }
            catch (DeviceException ex)
            {
                return "ERR " + (int)BLLError.ReaderNotConnected + " " + ex.Message;
            }
        }

        private string Read(ReadingUnit readingUnit)
        {
            var unit = readingUnit == ReadingUnit.RFReader ? Bll4.ReadUnit.ExternalAntenna : Bll4.ReadUnit.InternalAntenna;
            var answer = new StringBuilder("OK");
            foreach (var data in _co460.Bll4Device.ReadTorvoZo(unit, Bll4.ReadFlags.None))
            {
                var layer = data as Bll4.Layer;
                if (layer == null)
                {
                    _directory = (Bll4.Directory)data;
                    answer.Append(' ').Append(_directory.ChipId.ToString(CultureInfo.InvariantCulture)).Append(' ').Append(_directory.SerialNumber.ToString(CultureInfo.InvariantCulture)).Append(" 0 0");
                    continue;
                }
                var header = Bytes(layer.LevelData.FixedBits);
                var expiry = header.Length > ExpiryFormat.Length ? Encoding.ASCII.GetString(header, 0, ExpiryFormat.Length) : DateTime.MinValue.ToString(ExpiryFormat, CultureInfo.InvariantCulture);
                var singleUse = header.Length > ExpiryFormat.Length && header[ExpiryFormat.Length] == (byte)'1';
                answer.Append(' ').Append(string.Join(",", layer.LayerNumber.ToString(CultureInfo.InvariantCulture), layer.ApplicationNumber.ToString(CultureInfo.InvariantCulture),
                    layer.CompanyNumber.ToString(CultureInfo.InvariantCulture), expiry, singleUse ? "1" : "0", BitConverter.ToString(Bytes(layer.LevelData.VariableBits)).Replace("-", "")));
            }
            return answer.ToString();
        }

        /// <summary>WRITE chip serial layer...: a layer numbered 0 is created, the others written over.</summary>
        private string Write(string[] t)
        {
            var directory = CurrentCard(t[1], t[2]);
            var numbers = new List<string>();
            for (int i = 3; i < t.Length; i++)
            {
                var p = t[i].Split(',');
                var data = new byte[p[5].Length / 2];
                for (int j = 0; j < data.Length; j++)
                    data[j] = byte.Parse(p[5].Substring(2 * j, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                var layerData = new Bll4.LayerData(new BitArray(Encoding.ASCII.GetBytes(p[3] + p[4])), new BitArray(data));
                int number = int.Parse(p[0], CultureInfo.InvariantCulture);
                int application = int.Parse(p[1], CultureInfo.InvariantCulture);
                int company = int.Parse(p[2], CultureInfo.InvariantCulture);
                if (number == 0)
                    number = _co460.Bll4Device.CreateLayer(directory, application, company, layerData, Bll4.WriteFlags.None);
                else
                    _co460.Bll4Device.WriteLayer(directory, number, application, company, layerData, Bll4.WriteFlags.None);
                numbers.Add(number.ToString(CultureInfo.InvariantCulture));
            }
            return ("OK " + string.Join(" ", numbers)).Trim();
        }

        /// <summary>The directory of the chip named by the telegram, read at the antenna of the last read.</summary>
        private Bll4.Directory CurrentCard(string chipId, string serialNumber)
        {
            var directory = _co460.Bll4Device.ReadDirectory(_directory != null ? _directory.ReadUnit : Bll4.ReadUnit.InternalAntenna, Bll4.ReadFlags.None);
            if (directory.ChipId.ToString(CultureInfo.InvariantCulture) != chipId || directory.SerialNumber.ToString(CultureInfo.InvariantCulture) != serialNumber)
                throw new Bll4DeviceException(Bll4ErrorCode.ReadError);
            return directory;
        }

        private static byte[] Bytes(BitArray bits)
        {
            var bytes = new byte[(bits.Length + 7) / 8];
            bits.CopyTo(bytes, 0);
            return bytes;
        }

        public override string ToString()
        {
            return "Co460";
        }
    }
}
