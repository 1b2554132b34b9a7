using System;

namespace TorvoZo.CP.KeyDecode
{
}

namespace TorvoZo.CP.KeyProducts
{
    /// <summary>
    /// Decodes the chip flag bytes of a key product:
    /// byte 0 = card info flags; byte 1 = thermal type (bits 0-2) and structure (bits 4-7);
    /// byte 2 = manufacturer (bits 0-4) and manufacturer category (bits 6-7);
    /// byte 3 = format (bits 0-1) and segment identifier (bits 2-7).
    /// A value whose byte is missing stays Undefined.
    /// </summary>
    public class CardFlags
    {
        private TorvoZo.DataCarriers.CardFlags.CardInfo _infoFlags = TorvoZo.DataCarriers.CardFlags.CardInfo.None;
        private TorvoZo.DataCarriers.CardFlags.ThermalType _thermalType = TorvoZo.DataCarriers.CardFlags.ThermalType.Undefined;
        private TorvoZo.DataCarriers.CardFlags.Structure _structure = TorvoZo.DataCarriers.CardFlags.Structure.Undefined;
        private TorvoZo.DataCarriers.CardFlags.Manufacturer _manufacturer = TorvoZo.DataCarriers.CardFlags.Manufacturer.Undefined;
        private TorvoZo.DataCarriers.CardFlags.ManufacturerCategory _manufacturerCategory = TorvoZo.DataCarriers.CardFlags.ManufacturerCategory.Undefined;
        private TorvoZo.DataCarriers.CardFlags.Format _format = TorvoZo.DataCarriers.CardFlags.Format.Undefined;
        private int _segmentIdentifier;

        public static CardFlags Create(byte[] bytes)
        {
            if (bytes == null)
                throw new ArgumentNullException("bytes");
            CardFlags flags = new CardFlags();
            if (bytes.Length > 0)
                flags._infoFlags = (TorvoZo.DataCarriers.CardFlags.CardInfo)bytes[0];
            if (bytes.Length > 1)
            {
                flags._thermalType = (TorvoZo.DataCarriers.CardFlags.ThermalType)(bytes[1] & 0x07);
                flags._structure = (TorvoZo.DataCarriers.CardFlags.Structure)(bytes[1] >> 4);
            }
            if (bytes.Length > 2)
            {
                flags._manufacturer = (TorvoZo.DataCarriers.CardFlags.Manufacturer)(bytes[2] & 0x1F);
                int category = bytes[2] >> 6;
                if (Enum.IsDefined(typeof(TorvoZo.DataCarriers.CardFlags.ManufacturerCategory), category))
                    flags._manufacturerCategory = (TorvoZo.DataCarriers.CardFlags.ManufacturerCategory)category;
            }
            if (bytes.Length > 3)
            {
                int format = bytes[3] & 0x03;
                if (Enum.IsDefined(typeof(TorvoZo.DataCarriers.CardFlags.Format), format))
                    flags._format = (TorvoZo.DataCarriers.CardFlags.Format)format;
                flags._segmentIdentifier = bytes[3] >> 2;
            }
            return flags;
        }

        public TorvoZo.DataCarriers.CardFlags.CardInfo InfoFlagsInfo { get { return _infoFlags; } }
        public TorvoZo.DataCarriers.CardFlags.ThermalType ThermalTypeInfo { get { return _thermalType; } }
        public TorvoZo.DataCarriers.CardFlags.Structure StructureInfo { get { return _structure; } }
        public int SegmentIdentifier { get { return _segmentIdentifier; } }
        public TorvoZo.DataCarriers.CardFlags.ManufacturerCategory ManufacturerCategoryInfo { get { return _manufacturerCategory; } }
        public TorvoZo.DataCarriers.CardFlags.Manufacturer ManufacturerInfo { get { return _manufacturer; } }
        public TorvoZo.DataCarriers.CardFlags.Format FormatInfo { get { return _format; } }
    }

    /// <summary>
    /// What the serial number (ISO 14443A UID, read as one big-endian number) tells about a chip:
    /// a 4 byte UID is a single size UID (a first byte 0x08 marks a random one) and names no maker;
    /// a 5 to 7 byte UID is a double size UID whose first byte is the maker's ISO/IEC 7816-6 code.
    /// SizeInBytes is the length of the UID. An unreadable serial gives empty information.
    /// </summary>
    public class ChipInfo
    {
        private string _name = "";
        private string _manufacturer = "";
        private int _sizeInBytes;

        public static ChipInfo ChipTypeInformation(string serial)
        {
            ChipInfo info = new ChipInfo();
            ulong uid;
            if (!ulong.TryParse(serial, out uid) || uid == 0 || uid > 0xFFFFFFFFFFFFFFUL)
                return info;
            byte first;
            if (uid <= 0xFFFFFFFFUL)
            {
                info._sizeInBytes = 4;
                first = (byte)(uid >> 24);
                info._name = first == 0x08 ? "ISO 14443A random UID" : "ISO 14443A single size UID";
            }
            else
            {
                info._sizeInBytes = 7;
                first = (byte)(uid >> 48);
                info._name = "ISO 14443A double size UID";
                info._manufacturer = ManufacturerName(first);
            }
            return info;
        }

        private static string ManufacturerName(byte code)
        {
            switch (code)
            {
                case 0x02: return "STMicroelectronics";
                case 0x04: return "NXP Semiconductors";
                case 0x05: return "Infineon Technologies";
                case 0x07: return "Texas Instruments";
                case 0x16: return "EM Microelectronic-Marin";
                default: return "";
            }
        }

        public string Name { get { return _name; } }
        public string Manufacturer { get { return _manufacturer; } }
        public int SizeInBytes { get { return _sizeInBytes; } }
    }
}
