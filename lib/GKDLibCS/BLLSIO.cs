// A coding unit of the ticket-reader family (gate readers on a SIO 450 serial link, and the
// KeyDetector DUO): the BLL telegrams of BLLDevice go to the device's BLL4 chip unit (058), as
// its messages over the device's communication.
using System;
using BitArray = System.Collections.BitArray;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using TorvoZo.Communications;
using TorvoZo.Devices;

namespace GKDLibCS
{
    /// <summary>
    /// A BLLDevice layer is kept as the BLL4 layer of its application and company: its fixed data
    /// is the expiry as "yyyyMMddHHmmss" (ASCII) followed by the layer's data, its variable data
    /// one byte, 1 for a single-use layer. The link is the device's: disposing the BLLSIO leaves it
    /// open (037 and GuiKDReader make one per operation over the device they keep connected).
    /// </summary>
    public class BLLSIO : BLLDevice
    {
        private readonly Communication _communication;
        private readonly Bll4 _bll4;
        private Bll4.ReadUnit _readUnit = Bll4.ReadUnit.Default;
        private Bll4.Directory _directory;

        public BLLSIO(Communication communication)
        {
            _communication = communication;
            _bll4 = new Bll4(new TicketReaderFamilyIO(communication), null);
        }

        /// <summary>The device of a family on a serial port (Duo: KeyDetector DUO, KDLibro: key-detector gate, MiTW63: mobile reader gate, CR95HFSIO: SD805).</summary>
        public static TicketReaderFamily CreateTicketReaderFamilyDevice(string portName, TicketReaderFamilyEnum family)
        {
            switch (family)
            {
                case TicketReaderFamilyEnum.Duo:
                    return new KeyDetectorDuoFamily(portName);
                case TicketReaderFamilyEnum.KDLibro:
                    return BaseDeviceFactory.CreateKeyDetectorGateDevice(portName);
                case TicketReaderFamilyEnum.MiTW63:
                    return BaseDeviceFactory.CreateMobileReaderGateDevice(portName);
                case TicketReaderFamilyEnum.CR95HFSIO:
                    return BaseDeviceFactory.CreateSD805Device(portName);
                default:
                    throw new BLLException(BLLError.InvalidSetParameter, family + " is not a ticket-reader family device");
            }
        }

        /// <summary>One telegram carried out by the BLL4 unit, answered as BLLDevice reads it.</summary>
        protected override string Transceive(string telegram)
        {
            string[] t = telegram.Split(' ');
            try
            {
                switch (t[0])
                {
                    case "READ":
                        _readUnit = int.Parse(t[1], CultureInfo.InvariantCulture) == (int)ReadingUnit.RFReader ? Bll4.ReadUnit.ExternalAntenna : Bll4.ReadUnit.InternalAntenna;
                        _directory = _bll4.ReadDirectory(_readUnit, Bll4.ReadFlags.ChipFlags);
                        StringBuilder card = new StringBuilder("OK " + _directory.ChipId.ToString(CultureInfo.InvariantCulture) + " " + _directory.SerialNumber.ToString(CultureInfo.InvariantCulture) + " 0 0");
                        foreach (Bll4.DirectoryEntry entry in _directory.DirectoryEntries)
                            card.Append(' ').Append(FormatLayer(_bll4.ReadLayer(_directory, (byte)entry.LayerNumber)));
                        return card.ToString();
                    case "WRITE":
                        Bll4.Directory chip = Chip(t[1], t[2]);
                        List<string> numbers = new List<string>();
                        for (int i = 3; i < t.Length; i++)
                        {
                            string[] f = t[i].Split(',');
                            int number = int.Parse(f[0], CultureInfo.InvariantCulture);
                            int application = int.Parse(f[1], CultureInfo.InvariantCulture), company = int.Parse(f[2], CultureInfo.InvariantCulture);
                            if (number == 0)
                                number = _bll4.CreateLayer(chip, application, company, LayerData(f), Bll4.WriteFlags.None);
                            else
                                _bll4.WriteLayer(chip, number, application, company, LayerData(f), Bll4.WriteFlags.None);
                            numbers.Add(number.ToString(CultureInfo.InvariantCulture));
                        }
                        return ("OK " + string.Join(" ", numbers.ToArray())).Trim();
                    case "DELETEALL":
                        Bll4.Directory all = Chip(t[1], t[2]);
                        foreach (Bll4.DirectoryEntry entry in _bll4.ReadDirectory(_readUnit, Bll4.ReadFlags.ChipFlags).DirectoryEntries)
                            _bll4.DeleteLayer(all, entry.LayerNumber);
                        return "OK";
                    case "DELETE":
                        _bll4.DeleteLayer(_directory, int.Parse(t[1], CultureInfo.InvariantCulture));
                        return "OK";
                    case "ENABLE":
                        // No chip-id whitelist: the unit reads every chip.
                        _bll4.ClearChipIds();
                        return "OK";
                    case "AUTH":
                        _bll4.SetPermissionTable(Bll4.CreatePermissionTable(AccessSystemConfig.None), true);
                        return "OK";
                    case "VERSION":
                        return "OK " + _bll4.GetStatusInfo();
                    case "ID":
                        return "OK " + _bll4.GetId().ToString(CultureInfo.InvariantCulture);
                    default:
                        return "ERR " + (int)BLLError.InvalidSetParameter + " " + t[0] + " is no BLL4 command";
                }
            }
            catch (Bll4DeviceException ex)
            {
                // The module's read error: no chip in the field.
                return "ERR " + (int)BLLError.NoRFDataCarrierFound + " " + ex.Message;
            }
            catch (Exception ex)
            {
                return "ERR " + (int)BLLError.ReaderNotConnected + " " + ex.Message;
            }
        }

        private Bll4.Directory Chip(string chipId, string serialNumber)
        {
            return new Bll4.Directory(uint.Parse(chipId, CultureInfo.InvariantCulture), ulong.Parse(serialNumber, CultureInfo.InvariantCulture), _readUnit);
        }

        private static Bll4.LayerData LayerData(string[] f)
        {
            byte[] data = new byte[f[5].Length / 2];
            for (int i = 0; i < data.Length; i++)
                data[i] = byte.Parse(f[5].Substring(2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            byte[] fixedData = new byte[14 + data.Length];
            Encoding.ASCII.GetBytes(f[3]).CopyTo(fixedData, 0);
            data.CopyTo(fixedData, 14);
            return new Bll4.LayerData(new BitArray(fixedData), new BitArray(new byte[] { (byte)(f[4] == "1" ? 1 : 0) }));
        }

        private static string FormatLayer(Bll4.Layer layer)
        {
            byte[] fixedData = Bytes(layer.LevelData.FixedBits);
            byte[] variableData = Bytes(layer.LevelData.VariableBits);
            return string.Join(",", layer.LayerNumber.ToString(CultureInfo.InvariantCulture), layer.ApplicationNumber.ToString(CultureInfo.InvariantCulture),
                layer.CompanyNumber.ToString(CultureInfo.InvariantCulture), Encoding.ASCII.GetString(fixedData, 0, 14),
                variableData.Length > 0 && variableData[0] == 1 ? "1" : "0", BitConverter.ToString(fixedData, 14).Replace("-", ""));
        }

        private static byte[] Bytes(BitArray bits)
        {
            byte[] bytes = new byte[(bits.Length + 7) / 8];
            bits.CopyTo(bytes, 0);
            return bytes;
        }

        public override string ToString()
        {
            return "SIO " + _communication.InternalID;
        }

        /// <summary>
        /// The KeyDetector DUO as a device of the ticket-reader family: on its serial port at 19200
        /// baud, its messages framed with host address 1 and device address 0 and acknowledged with
        /// 'Q', as the SIO 450 simple protocol frames them; its status texts say what it is.
        /// </summary>
        private class KeyDetectorDuoFamily : TicketReaderFamily
        {
            public KeyDetectorDuoFamily(string portName)
                : base(CommunicationFactory.CreateCommunicationStack(
                    new SerialCommunicationConfig { PortName = portName, Baudrate = EBaudrate.Baud19200, Parity = EParity.None, DataBits = EDataBits.Bits8, StopBits = EStopBits.StopBits1 },
                    new TorvoZoSIO450SimpleProtocolConfig(0x01, 0x00)))
            {
            }

            public override void Connect()
            {
                ConnectToSD705("KeyDetector DUO", "SD589");
            }

            protected override void CheckDeviceType(string fullProgramVersion)
            {
                if (!fullProgramVersion.StartsWith("VKM", StringComparison.OrdinalIgnoreCase))
                    throw new DeviceException("physical device is not a 'KeyDetector DUO' device!");
            }

            protected override void CheckDeviceType(Bll4.SioVersionInfo sioVersionInfo)
            {
                throw new DeviceException("a 'KeyDetector DUO' reports no SIO version");
            }

            public override bool IsWirelessConnection()
            {
                return false;
            }

            protected override DeviceTypeInformation CreateTypeInformation()
            {
                return new DeviceTypeInformation("KeyDetector DUO", "Main", "KDDuo");
            }

            protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
            {
                return new List<SerialNumberInfo>();
            }

            protected override IList<VersionInfo> CreateVersionInfoCollection()
            {
                return new List<VersionInfo>();
            }
        }
    }
}
