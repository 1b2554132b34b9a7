using System;

using System.Collections.Generic;
using System.Text;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Builds a BLL4 message: the command letter, then the arguments, numbers big endian, bit
    /// strings as their bit count (16 bit) and the bits packed low bit first, a date as year-2000,
    /// month, day (three zeros: none).
    /// </summary>
    internal class Bll4Writer
    {
        private readonly List<byte> _bytes = new List<byte>();

        public Bll4Writer(byte command)
        {
            _bytes.Add(command);
        }

        public Bll4Writer U8(int value)
        {
            _bytes.Add((byte)value);
            return this;
        }

        public Bll4Writer U16(int value)
        {
            return U8(value >> 8).U8(value);
        }

        public Bll4Writer U32(uint value)
        {
            return U16((int)(value >> 16)).U16((int)(value & 0xFFFF));
        }

        public Bll4Writer U64(ulong value)
        {
            return U32((uint)(value >> 32)).U32((uint)value);
        }

        public Bll4Writer Bytes(byte[] data)
        {
            _bytes.AddRange(data);
            return this;
        }

        public Bll4Writer Bits(System.Collections.BitArray bits)
        {
            byte[] data = new byte[(bits.Length + 7) / 8];
            bits.CopyTo(data, 0);
            return U16(bits.Length).Bytes(data);
        }

        public Bll4Writer Date(DateTime? date)
        {
            if (date == null)
                return U8(0).U8(0).U8(0);
            return U8(date.Value.Year - 2000).U8(date.Value.Month).U8(date.Value.Day);
        }

        public byte[] ToArray()
        {
            return _bytes.ToArray();
        }
    }

    /// <summary>Reads the fields of a BLL4 reply in the layout of <see cref="Bll4Writer"/>.</summary>
    internal class Bll4Reader
    {
        private readonly byte[] _data;
        private int _index;

        public Bll4Reader(byte[] data, int index)
        {
            _data = data;
            _index = index;
        }

        /// <summary>The whole reply, the echoed command included.</summary>
        public byte[] Data
        {
            get { return _data; }
        }

        public int U8()
        {
            if (_index >= _data.Length)
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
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
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            byte[] result = new byte[count];
            Array.Copy(_data, _index, result, 0, count);
            _index += count;
            return result;
        }

        public byte[] Rest()
        {
            return Bytes(_data.Length - _index);
        }

        public string Ascii()
        {
            return Encoding.ASCII.GetString(Rest());
        }

        public System.Collections.BitArray Bits()
        {
            int length = U16();
            System.Collections.BitArray bits = new System.Collections.BitArray(Bytes((length + 7) / 8));
            bits.Length = length;
            return bits;
        }

        public DateTime? Date()
        {
            int year = U8(), month = U8(), day = U8();
            if (year == 0 && month == 0 && day == 0)
                return null;
            return new DateTime(2000 + year, month, day);
        }
    }
}
