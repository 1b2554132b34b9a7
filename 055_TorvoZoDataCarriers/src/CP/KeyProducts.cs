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
}
