// Stand-in for the BLL4 chip unit of a coder or reader, which can't be had here: it answers the
// module's messages (command letter, arguments big endian; reply echoes the letter, 'F' + code on
// error) for one chip that lies in the field, and keeps what is written to it in memory.
using System;
using System.Collections.Generic;
using System.Text;

namespace Bll4StandIn
{
    public class Bll4Module
    {
        private const byte NoError = 0x80;
        private const byte ReadError = 0x8D;
        private const byte InvalidLayer = 0x87;
        private const byte InvalidCommand = 0x9E;

        private class RfLayer
        {
            public int Application, Company;
            public byte[] FixedBits, VariableBits;
        }

        private class FreeSpaceLayer
        {
            public byte DirectoryFlags;
            public byte[] Expiration;
            public byte[] Data;
        }

        private readonly SortedDictionary<int, RfLayer> _layers = new SortedDictionary<int, RfLayer>();
        private readonly SortedDictionary<int, FreeSpaceLayer> _freeSpace = new SortedDictionary<int, FreeSpaceLayer>();
        private readonly List<byte[]> _configRecords = new List<byte[]>();
        private readonly List<byte[]> _permissionTable = new List<byte[]>();
        private readonly List<uint> _chipIds = new List<uint>();

        public Bll4Module()
        {
            ModuleId = 0x4B440001;
            ChipId = 0x00000123;
            SerialNumber = 2739871;
            ChipFlags = new byte[] { 0x41, 0x23, 0x93, 0x0A };
            ChipPresent = true;
        }

        public uint ModuleId { get; set; }
        public uint ChipId { get; set; }
        public ulong SerialNumber { get; set; }
        public byte[] ChipFlags { get; set; }
        public bool ChipPresent { get; set; }

        /// <summary>Another card laid in the field: its chip, with no layers yet.</summary>
        public void LayCard(uint chipId, ulong serialNumber)
        {
            lock (this)
            {
                ChipId = chipId;
                SerialNumber = serialNumber;
                _layers.Clear();
                _freeSpace.Clear();
                ChipPresent = true;
            }
        }

        /// <summary>Answers one message.</summary>
        public byte[] Handle(byte[] message)
        {
            lock (this)
            {
                try
                {
                    return Answer(message);
                }
                catch (IndexOutOfRangeException)
                {
                    return Error(InvalidCommand);
                }
            }
        }

        private static byte[] Error(byte code)
        {
            return new byte[] { (byte)'F', code };
        }

        private byte[] Answer(byte[] m)
        {
            Reader r = new Reader(m);
            byte cmd = (byte)r.U8();
            Writer w = new Writer(cmd);
            switch ((char)cmd)
            {
                case 'i':
                    return w.U32(ModuleId).ToArray();
                case 's':
                    return w.Bytes(Encoding.ASCII.GetBytes("BLL4 stand-in 4.0.0")).ToArray();
                case 'g':
                    return w.U32(0).ToArray();
                case 'z':
                    _chipIds.Clear();
                    for (int n = r.U8(); n > 0; n--)
                        _chipIds.Add(r.U32());
                    return w.ToArray();
                case 'P':
                    r.U8();
                    _permissionTable.Clear();
                    for (int n = r.U8(); n > 0; n--)
                        _permissionTable.Add(r.Bytes(r.U8()));
                    return w.ToArray();
                case 'G':
                    w.U8(_configRecords.Count);
                    foreach (byte[] record in _configRecords)
                        w.U8(record.Length).Bytes(record);
                    return w.ToArray();
                case 'R':
                    _configRecords.Clear();
                    for (int n = r.U8(); n > 0; n--)
                        _configRecords.Add(r.Bytes(r.U8()));
                    return w.ToArray();
            }

            if (!ChipPresent)
                return Error(ReadError);

            switch ((char)cmd)
            {
                case 'r':
                    return Chip(w.U8(1), r.U8()).ToArray();
                case 'C':
                    return Chip(w, r.U8()).ToArray();
                case 'O':
                    return Chip(w, r.U8()).ToArray();
                case 'd':
                    Chip(w, r.U8()).U8(_layers.Count);
                    foreach (KeyValuePair<int, RfLayer> layer in _layers)
                        w.U8(layer.Key).U16(layer.Value.Application).U16(layer.Value.Company);
                    return w.ToArray();
                case 'b':
                    return w.Bytes(r.Rest()).ToArray();
            }

            // commands for the chip in the field: chip id, serial number, read unit
            if (r.U32() != ChipId || r.U64() != SerialNumber)
                return Error(ReadError);
            r.U8();
            switch ((char)cmd)
            {
                case 'e':
                    {
                        int number = r.U8();
                        RfLayer layer;
                        if (!_layers.TryGetValue(number, out layer))
                            return Error(ReadError);
                        return w.U8(number).U16(layer.Application).U16(layer.Company).Bytes(layer.FixedBits).Bytes(layer.VariableBits).ToArray();
                    }
                case 'n':
                case 'w':
                    {
                        r.U8();
                        int number = cmd == 'w' ? r.U8() : NextNumber(_layers.Keys);
                        RfLayer layer = new RfLayer();
                        layer.Application = r.U16();
                        layer.Company = r.U16();
                        layer.FixedBits = r.BitString();
                        layer.VariableBits = r.BitString();
                        if (cmd == 'w' && !_layers.ContainsKey(number))
                            return Error(InvalidLayer);
                        _layers[number] = layer;
                        return cmd == 'n' ? w.U8(number).ToArray() : w.ToArray();
                    }
                case 'k':
                    return _layers.Remove(r.U8()) ? w.ToArray() : Error(InvalidLayer);
                case 'h':
                    if (_freeSpace.Count == 0)
                        return Error(ReadError);
                    w.U8(_freeSpace.Count);
                    foreach (KeyValuePair<int, FreeSpaceLayer> layer in _freeSpace)
                        w.U8(layer.Key).U8(layer.Value.DirectoryFlags).Bytes(layer.Value.Expiration);
                    return w.ToArray();
                case 'j':
                    {
                        int number = r.U8();
                        FreeSpaceLayer layer;
                        if (!_freeSpace.TryGetValue(number, out layer))
                            return Error(ReadError);
                        return w.U8(number).U8(0).U8(0).U8(layer.DirectoryFlags).Bytes(layer.Expiration).U8(0)
                            .U16(layer.Data.Length).Bytes(layer.Data).ToArray();
                    }
                case 'm':
                case 'o':
                    {
                        FreeSpaceLayer layer = new FreeSpaceLayer();
                        layer.DirectoryFlags = (byte)r.U8();
                        int number = cmd == 'o' ? r.U8() : NextNumber(_freeSpace.Keys);
                        layer.Expiration = r.Bytes(3);
                        layer.Data = r.Bytes(r.U16());
                        if (cmd == 'o' && !_freeSpace.ContainsKey(number))
                            return Error(InvalidLayer);
                        _freeSpace[number] = layer;
                        return cmd == 'm' ? w.U8(number).ToArray() : w.ToArray();
                    }
                case 'q':
                    return _freeSpace.Remove(r.U8()) ? w.ToArray() : Error(InvalidLayer);
            }
            return Error(InvalidCommand);
        }

        private static int NextNumber(IEnumerable<int> used)
        {
            int number = 1;
            foreach (int n in used)
                if (n == number)
                    number++;
            return number;
        }

        private Writer Chip(Writer w, int readUnit)
        {
            return w.U32(ChipId).U64(SerialNumber).U8(readUnit).U8(1).U8(ChipFlags.Length).Bytes(ChipFlags);
        }

        private class Writer
        {
            private readonly List<byte> _bytes = new List<byte>();

            public Writer(byte command)
            {
                _bytes.Add(command);
            }

            public Writer U8(int value)
            {
                _bytes.Add((byte)value);
                return this;
            }

            public Writer U16(int value)
            {
                return U8(value >> 8).U8(value);
            }

            public Writer U32(uint value)
            {
                return U16((int)(value >> 16)).U16((int)(value & 0xFFFF));
            }

            public Writer U64(ulong value)
            {
                return U32((uint)(value >> 32)).U32((uint)value);
            }

            public Writer Bytes(byte[] data)
            {
                _bytes.AddRange(data);
                return this;
            }

            public byte[] ToArray()
            {
                return _bytes.ToArray();
            }
        }

        private class Reader
        {
            private readonly byte[] _data;
            private int _index;

            public Reader(byte[] data)
            {
                _data = data;
            }

            public int U8()
            {
                return _data[_index++];
            }

            public int U16()
            {
                return (U8() << 8) | U8();
            }

            public uint U32()
            {
                return ((uint)U16() << 16) | (uint)U16();
            }

            public ulong U64()
            {
                return ((ulong)U32() << 32) | U32();
            }

            public byte[] Bytes(int count)
            {
                if (_index + count > _data.Length)
                    throw new IndexOutOfRangeException();
                byte[] result = new byte[count];
                Array.Copy(_data, _index, result, 0, count);
                _index += count;
                return result;
            }

            public byte[] Rest()
            {
                return Bytes(_data.Length - _index);
            }

            /// <summary>A bit string as sent: its bit count and bytes, kept as is.</summary>
            public byte[] BitString()
            {
                int bits = U16();
                byte[] data = Bytes((bits + 7) / 8);
                byte[] result = new byte[2 + data.Length];
                result[0] = (byte)(bits >> 8);
                result[1] = (byte)bits;
                data.CopyTo(result, 2);
                return result;
            }
        }
    }
}
