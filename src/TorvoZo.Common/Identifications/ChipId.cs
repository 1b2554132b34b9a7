using System;
using System.Collections.ObjectModel;

namespace TorvoZo.Common.Identifications
{
    /// <summary>
    /// Id of a chip type as the BLL4 readers report it (low 5 bits: chip family).
    /// </summary>
    [Serializable]
    public struct ChipId : IEquatable<ChipId>
    {
        private uint _value;

        public ChipId(uint value)
        {
            _value = value;
        }

        /// <summary>The numeric chip id; public for XML serialization.</summary>
        public uint Value
        {
            get { return _value; }
            set { _value = value; }
        }

        public static explicit operator ChipId(uint value)
        {
            return new ChipId(value);
        }

        public static implicit operator uint(ChipId chipId)
        {
            return chipId._value;
        }

        public static explicit operator int(ChipId chipId)
        {
            return (int)chipId._value;
        }

        public static bool operator ==(ChipId left, ChipId right)
        {
            return left._value == right._value;
        }

        public static bool operator !=(ChipId left, ChipId right)
        {
            return left._value != right._value;
        }

        public bool Equals(ChipId other)
        {
            return _value == other._value;
        }

        public override bool Equals(object obj)
        {
            return obj is ChipId && Equals((ChipId)obj);
        }

        public override int GetHashCode()
        {
            return _value.GetHashCode();
        }

        public override string ToString()
        {
            return _value.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }

    /// <summary>A list of chip ids, e.g. the chip types a reader accepts.</summary>
    [Serializable]
    public class ChipIdCollection : Collection<ChipId>
    {
        /// <summary>The ids for traces, e.g. "(12, 8, 11)".</summary>
        public string ToExtendedString()
        {
            string[] ids = new string[Count];
            for (int i = 0; i < Count; i++)
                ids[i] = this[i].ToString();
            return "(" + string.Join(", ", ids) + ")";
        }
    }
}
