// Data carriers (key cards) as the reader returns them: descriptor, directory of layers, layers.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace GKDLibCS
{
    public class RFDataCarrierDescriptor
    {
        public int ChipId { get; set; }
        public ulong SerialNumber { get; set; }
        public bool IsSingleUse { get; set; }
        public bool IsSingleLayer { get; set; }

        /// <summary>"chip-serial", e.g. chip 12 and serial 34567 give "12-34567".</summary>
        public override string ToString()
        {
            return ChipId.ToString(CultureInfo.InvariantCulture) + "-" + SerialNumber.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>"chip-serial-check", the check digit being the Luhn digit over chip and serial.</summary>
        public string ToStringWithLuhnNumber()
        {
            return ToString() + "-" + LuhnDigit(ChipId.ToString(CultureInfo.InvariantCulture) + SerialNumber.ToString(CultureInfo.InvariantCulture));
        }

        private static int LuhnDigit(string digits)
        {
            int sum = 0;
            bool doubleIt = true;
            for (int i = digits.Length - 1; i >= 0; i--)
            {
                int d = digits[i] - '0';
                if (doubleIt) { d *= 2; if (d > 9) d -= 9; }
                sum += d;
                doubleIt = !doubleIt;
            }
            return (10 - sum % 10) % 10;
        }

        public override bool Equals(object obj)
        {
            var other = obj as RFDataCarrierDescriptor;
            return other != null && other.ChipId == ChipId && other.SerialNumber == SerialNumber;
        }

        public override int GetHashCode()
        {
            return ChipId ^ SerialNumber.GetHashCode();
        }
    }

    public class DirectoryEntry
    {
        public int LayerNumber { get; set; }
        public int ApplicationNumber { get; set; }
        public int CompanyNumber { get; set; }
        public DateTime ExpiryDate { get; set; }
    }

    public class Directory
    {
        public RFDataCarrierDescriptor Descriptor { get; set; }
        public List<DirectoryEntry> Entries { get; private set; }
        public ReadingUnit ActualReadingUnit { get; set; }

        public Directory()
        {
            Entries = new List<DirectoryEntry>();
        }

        public int ChipId { get { return Descriptor.ChipId; } }
        public ulong SerialNumber { get { return Descriptor.SerialNumber; } }

        public DirectoryEntry FindEntry(int applicationNumber, int companyNumber)
        {
            return Entries.Find(e => e.ApplicationNumber == applicationNumber && e.CompanyNumber == companyNumber);
        }
    }

    public class RFLayer
    {
        /// <summary>0 until the reader has written the layer.</summary>
        public int LayerNumber { get; set; }
        public int ApplicationNumber { get; set; }
        public int CompanyNumber { get; set; }
        public DateTime ExpiryDate { get; set; }
        public bool IsSingleUse { get; set; }
        public byte[] Data { get; set; }

        public RFLayer()
        {
            Data = new byte[0];
        }
    }

    /// <summary>A card with the layers that were read or are to be written.</summary>
    public class RFDataCarrier
    {
        public RFDataCarrierDescriptor Descriptor { get; set; }
        public List<RFLayer> Layers { get; private set; }
        public ReadingUnit ActualReadingUnit { get; set; }

        public RFDataCarrier()
        {
            Layers = new List<RFLayer>();
        }

        /// <summary>A carrier for the card of a directory, with no layer read yet.</summary>
        public RFDataCarrier(Directory directory) : this()
        {
            Descriptor = directory.Descriptor;
            ActualReadingUnit = directory.ActualReadingUnit;
        }

        public RFLayer FindLayer(int applicationNumber, int companyNumber)
        {
            return Layers.Find(l => l.ApplicationNumber == applicationNumber && l.CompanyNumber == companyNumber);
        }
    }
}
