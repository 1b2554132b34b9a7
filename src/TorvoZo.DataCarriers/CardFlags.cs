#region Using Directives

using System;
using System.Globalization;
using System.Xml;
using System.Xml.Serialization;
using System.Text;
using System.Diagnostics.CodeAnalysis;

using TorvoZo.CP.KeyProducts;

#endregion

namespace TorvoZo.DataCarriers
{
    ///<summary>
    ///This class represents signal chip flags data of an specified identification / data carrier.
    ///</summary>
    ///<remarks>
    ///<b>Legend for dependencies:</b> <br/> 
    ///ri = right identifier (NEXT G2 context) <br/>
    ///il = info layer (NEXT G2 context)
    ///</remarks>
    [Serializable()]
    [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
    public class CardFlags : ICloneable
    {
        ///<summary>
        ///Create a new instance of the <see cref="CardFlags"/> class.
        ///</summary>
        ///<param name="chipFlagsVersion">integer value that represent the card flag version of specified flags bytes</param>
        ///<param name="chipFlagsBytes">array of bytes read out of signal chip card flags; may be <see langword="null"/> if no flags specified</param>
        ///<returns>a fully initialized instance of the <see cref="CardFlags"/> class or <see langword="null"/></returns>
        ///<remarks>
        ///Currently there's only one (1) version known and supported.
        ///</remarks>
        [SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bytes")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "chipFlagsVersion")]
        public static CardFlags Create(int chipFlagsVersion, Byte[] chipFlagsBytes)
        {
            // Null is returned, not an empty instance, when the chip bytes are null or empty, so
            // callers must check the result before use. The version argument is never read; the
            // bytes alone decide the decoding.
            CardFlags flags = null;
            if (chipFlagsBytes != null && chipFlagsBytes.Length > 0)
            {
                // The chip bytes are decoded by the type of the same name in
                // TorvoZo.CP.KeyProducts, and each decoded value is copied below into this class's
                // own fields.
                TorvoZo.CP.KeyProducts.CardFlags cardInformation = TorvoZo.CP.KeyProducts.CardFlags.Create(chipFlagsBytes);
                CardFlags.CardInfo cardInfo = cardInformation.InfoFlagsInfo;
                CardFlags.ThermalType thermalType = cardInformation.ThermalTypeInfo;
                CardFlags.Structure structure = cardInformation.StructureInfo;
                int segmentId = cardInformation.SegmentIdentifier;
                CardFlags.ManufacturerCategory manufacturerCategory = cardInformation.ManufacturerCategoryInfo;
                CardFlags.Manufacturer manufacturer = cardInformation.ManufacturerInfo;
                CardFlags.Format format = cardInformation.FormatInfo;
                // The caller's array is kept as raw data without a copy, so later changes to that
                // array show through Data.
                flags = new CardFlags(chipFlagsBytes, cardInfo, thermalType, structure, segmentId, manufacturerCategory, manufacturer, format);
            }
            return flags;
        }

        #region Attribut variables

        /// <summary>
        /// This field has no explicit start value, so a default-built instance reports
        /// CardInfo.None, while every other enum field starts as Undefined.
        /// </summary>
        private CardFlags.CardInfo _cardInfo;
        private CardFlags.ThermalType _thermalType = ThermalType.Undefined;
        private CardFlags.Structure _structure = Structure.Undefined;
        private int _segmentId;
        private CardFlags.Manufacturer _manufacturer = Manufacturer.Undefined;
        private CardFlags.ManufacturerCategory _manufacturerCategory = ManufacturerCategory.Undefined;
        private CardFlags.Format _format = Format.Undefined;
        /// <summary>
        /// Raw data starts as an empty array rather than null, so the copy constructor can read its
        /// Length. The eight-argument constructor stores the caller's argument here without a null
        /// check, though.
        /// </summary>
        private byte[] _rawData = new byte[0];

        #endregion

        #region Public enumerations

        ///<summary>
        /// Flags Enumeration description the info byte for the card.
        ///</summary>
        [Flags]
        [SuppressMessage("Microsoft.Naming", "CA1714:FlagsEnumsShouldHavePluralNames")]
        public enum CardInfo
        {
            /// <summary>
            /// Not set
            /// </summary>
            None = 0x00,
            /// <summary>
            /// Each member is a single bit, so one info byte can carry several of them at once;
            /// 0x41, for example, is OneTimeCodable together with HybridCard.
            /// </summary>
            OneTimeCodable = 0x01,
            /// <summary>
            /// The RFU bits are kept as named members so that bits read from a chip still have a
            /// name when the value is printed or written to XML.
            /// </summary>
            RFU1 = 0x02,
            RFU2 = 0x04,
            RFU3 = 0x08,
            WebShopsUsageOnly = 0x10,
            DtaNumberPrintedOn = 0x20,
            HybridCard = 0x40,
            NotPrintable = 0x80
        };

        ///<summary>
        /// Enumeration for the Thermal Type of the card
        ///</summary>
        public enum ThermalType
        {
            /// <summary>
            /// The members run from 0x00 to 0x07, so this value fits in three bits. Undefined is -1
            /// so it can never clash with a decoded value.
            /// </summary>
            OneTimePrintableFullSize = 0x00,
            OneTimePrintablePartialSize = 0x01,
            ThermoReWriteFullSize = 0x02,
            ThermoReWritePartialSize = 0x03,
            ThermoReWriteStripe = 0x04,
            RFU1 = 0x05,
            RFU2 = 0x06,
            NotPrintable = 0x07,
            Undefined = -1
        };

        ///<summary>
        /// Enumeration which describe the Structure / Size (1, 2, ...; Format A, B, ...) of the carrier.
        ///</summary>
        public enum Structure
        {
            /// <summary>
            /// The members run from 0x00 to 0x0F, which covers every value of a four-bit field. The
            /// RFU names fill the gaps so that decoding never leaves an unnamed number.
            /// </summary>
            IsoId1Laminated = 0x00,
            IsoId1Plastics = 0x01,
            IsoId1Paper = 0x02,
            Keyring = 0x03,
            Keywrist = 0x04,
            SwatchAccess = 0x05,
            LaksWatch = 0x06,
            IsoId3Laminated = 0x07,
            [SuppressMessage("Microsoft.Naming", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId = "XXL")]
            [SuppressMessage("Microsoft.Naming", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId = "x")]
            XXL45x100Laminated = 0x08,
            KeywristDisposable = 0x09,
            RFU1 = 0x0A,
            RFU2 = 0x0B,
            RFU3 = 0x0C,
            RFU4 = 0x0D,
            RFU5 = 0x0E,
            RFU6 = 0x0F,
            Undefined = -1
        };

        ///<summary>
        /// Enumeration describing the product version which is in the carrier.
        ///</summary>
        public enum Manufacturer
        {
            /// <summary>
            /// The members run from 0x00 to 0x1F, which covers every value of a five-bit field.
            /// Undefined is the only value outside that range.
            /// </summary>
            TorvozoHQ = 0x00,
            NagraID = 0x01,
            VisionCard = 0x02,
            Fleischhauer = 0x03,
            Swatch = 0x04,
            TORVOZOPrelamSales = 0x05,
            RFIDnPrint = 0x06,
            TorvozoRFU1 = 0x07,
            RFU1 = 0x08,
            RFU2 = 0x09,
            RFU3 = 0x0A,
            RFU4 = 0x0B,
            RFU5 = 0x0C,
            RFU6 = 0x0D,
            RFU7 = 0x0E,
            RFU8 = 0x0F,
            AxessH = 0x10,
            AxessG = 0x11,
            AxessF = 0x12,
            AxessE = 0x13,
            AxessD = 0x14,
            AxessC = 0x15,
            AxessB = 0x16,
            AxessA = 0x17,
            Paragon = 0x18,
            Isra = 0x19,
            Picdi = 0x1A,
            Modulistica = 0x1B,
            RFU9 = 0x1C,
            RFU10 = 0x1D,
            RFU11 = 0x1E,
            RFU12 = 0x1F,
            Undefined = -1
        };

        /// <summary>
        /// Manufacturer category
        /// </summary>
        public enum ManufacturerCategory
        {
            /// <summary>
            /// The value 0x01 has no member, so a decoded 1 would show up as the plain number 1 in
            /// ToString and in the XML output.
            /// </summary>
            Torvozo = 0x00,
            Axxess = 0x02,
            Other = 0x03,
            Undefined = -1
        };

        /// <summary>
        /// Data format
        /// </summary>
        public enum Format
        {
            /// <summary>
            /// Undefined is -1 so it stays apart from every value that can be decoded.
            /// </summary>
            Unformatted = 0x00,
            Proprietary = 0x01,
            FlexSpace = 0x02,
            Undefined = -1
        };

        #endregion

        #region Public constructors

        ///<overloads>Constructors doing various things.</overloads>
        ///<summary>
        ///Performs a default initialization of the new instance a class <see cref="CardFlags"/>.
        ///</summary>
        public CardFlags()
        {
        }

        ///<summary>
        ///Performs an initialization of the new instance of a class <see cref="CardFlags"/>.
        ///</summary>
        ///<param name="data">byte array of raw data; must no be <see langword="null"/></param>
        ///<param name="cardInfo">info managment bits. may be <see cref="CardInfo.None">None</see></param>
        ///<param name="thermalType">describes the thermal behavior. must not be <see cref="ThermalType.Undefined"/></param>
        ///<param name="structure">indiates the physical structure. must not be <see cref="Structure.Undefined"/></param>
        ///<param name="segmentId">identifies a referenced segment of chip.</param>
        ///<param name="manuCategory">identifies the manufacturer category. must not be <see cref="ManufacturerCategory.Undefined"/></param>
        ///<param name="manufacturer">identifies the manfacturer. must not be <see cref="Manufacturer.Undefined"/></param>
        ///<param name="format">indiates the usage format. must not be <see cref="Format.Undefined"/></param>
        public CardFlags(Byte[] data, CardFlags.CardInfo cardInfo, CardFlags.ThermalType thermalType, CardFlags.Structure structure, int segmentId, CardFlags.ManufacturerCategory manuCategory, CardFlags.Manufacturer manufacturer, CardFlags.Format format)
        {
            // The array is stored as given, with no copy and no null check. This differs from the
            // Data setter, which rejects null.
            _rawData = data;
            _cardInfo = cardInfo;
            _thermalType = thermalType;
            _structure = structure;
            _segmentId = segmentId;
            _manufacturerCategory = manuCategory;
            _manufacturer = manufacturer;
            _format = format;
        }

        ///<summary>
        ///Performs an initialization of the new instance of a class <see cref="CardFlags"/>.
        ///</summary>
        ///<param name="thermalType">describes the thermal behavior. must not be <see cref="ThermalType.Undefined"/></param>
        ///<param name="cardInfo">info management bits. may be <see cref="CardInfo.None">None</see></param>
        ///<param name="manufacturer">identifies the manfacturer. must not be <see cref="Manufacturer.Undefined"/></param>
        ///<param name="structure">indiates the physical structure. must not be <see cref="Structure.Undefined"/></param>
        public CardFlags(CardFlags.CardInfo cardInfo, CardFlags.ThermalType thermalType, CardFlags.Structure structure, CardFlags.Manufacturer manufacturer)
        {
            // This overload sets only four fields. Segment id stays 0, manufacturer category and
            // format stay Undefined, and raw data stays an empty array.
            _cardInfo = cardInfo;
            _thermalType = thermalType;
            _structure = structure;
            _manufacturer = manufacturer;
        }

        #endregion

        #region Public properties

        ///<summary>
        ///Obtains or sets the <see cref="CardInfo"/> value indicating the card type.
        ///</summary>
        public CardFlags.CardInfo CardInformation
        {
            get { return _cardInfo; }
            set { _cardInfo = value; }
        }

        ///<summary>
        ///Obtains or sets the <see cref="ThermalType"/> value.
        ///</summary>
        public CardFlags.ThermalType ThermalTypeInfo
        {
            get { return _thermalType; }
            set { _thermalType = value; }
        }

        ///<summary>
        ///Obtains or sets the <see cref="Structure"/> value.
        ///</summary>
        public CardFlags.Structure StructureInfo
        {
            get { return _structure; }
            set { _structure = value; }
        }

        /// <summary>
        /// Data format
        /// </summary>
        public CardFlags.Format FormatInfo
        {
            get { return _format; }
            set { _format = value; }
        }

        ///<summary>
        ///Segment identifier
        ///</summary>
        public int SegmentIdentifier
        {
            get { return _segmentId; }
            set { _segmentId = value; }
        }

        ///<summary>
        ///Product manufacturer category
        ///</summary>
        public CardFlags.ManufacturerCategory ManufacturerCategoryInfo
        {
            get { return _manufacturerCategory; }
            set { _manufacturerCategory = value; }
        }

        ///<summary>
        ///Product manufacturer
        ///</summary>
        public CardFlags.Manufacturer ManufacturerInfo
        {
            get { return _manufacturer; }
            set { _manufacturer = value; }
        }
        ///<summary>
        ///Obtains or sets the data byte values.
        ///</summary>
        [XmlAttribute(AttributeName = "RawData", DataType = "hexBinary")]
        [SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")]
        public Byte[] Data
        {
            get { return _rawData; }
            // The XmlAttribute marks this property to be serialized as a hexBinary attribute named
            // RawData; the enum properties carry no such marking.
            set
            {
                if (value == null)
                {
                    // Null is rejected so that raw data is never null through this path. The copy
                    // constructor depends on that when it reads the array's Length.
                    throw new ArgumentNullException("value");
                }
                // The caller's array is stored by reference, not copied.
                _rawData = value;
            }
        }

        #endregion

        #region Public instance methods

        ///<summary>
        ///Returns a <see cref="String"/> instance value representing a textual representation of the 
        ///current <see cref="CardFlags"/> instance for debugging purposes only.
        ///</summary>
        ///<returns><see cref="String"/> value containing textual representation</returns>
        ///<remarks>
        ///This string is for debugging purposes only and must not contain 
        ///any language dependent phrases because this string may never be shown to any user.
        ///</remarks>
        public override String ToString()
        {
            // Enum values are appended by name. A flags value with several bits set prints as a
            // comma-separated list, for example "OneTimeCodable, HybridCard".
            StringBuilder sb = new StringBuilder();
            sb.Append("CardFlags:");
            sb.Append("  Info=(");
            sb.Append(_cardInfo);
            sb.Append(")");
            sb.Append("  Thermal=");
            sb.Append(_thermalType);
            sb.Append("  Structure=");
            sb.Append(_structure);
            sb.Append("  SegmentId=");
            sb.Append(_segmentId);
            sb.Append("  Manufacturer=");
            sb.Append(_manufacturer);
            sb.Append("  ManufacturerType=");
            sb.Append(_manufacturerCategory);
            sb.Append("  Format=");
            sb.Append(_format);

            return sb.ToString();
        }

        ///<summary>
        ///Serializes and appends the current position of the TorvoZo XML file format.
        ///</summary>
        ///<param name="xmlWriter"><see cref="XmlWriter"/> instance to serialize to</param>
        public void Xml(XmlWriter xmlWriter)
        {
            // A null writer is rejected before the start element is written, so nothing partial
            // reaches the output.
            if (xmlWriter == null)
            {
                throw new ArgumentNullException("xmlWriter");
            }
            xmlWriter.WriteStartElement("CardFlags");
            // Enums are written by name, so renaming any enum member changes this XML output. Raw
            // data is not part of this element.
            xmlWriter.WriteAttributeString ("CardInfo", _cardInfo.ToString());
            xmlWriter.WriteAttributeString ("Thermal", _thermalType.ToString());
            xmlWriter.WriteAttributeString ("Structure", _structure.ToString());
            // The invariant culture keeps the number free of culture-specific formatting, so
            // readers in any locale can parse it.
            xmlWriter.WriteAttributeString ("SegmentId", _segmentId.ToString(CultureInfo.InvariantCulture));
            // The attribute name ManufacturerType holds the manufacturer category, the same label
            // ToString uses.
            xmlWriter.WriteAttributeString("ManufacturerType", _manufacturerCategory.ToString());
            xmlWriter.WriteAttributeString ("Manufacturer", _manufacturer.ToString ());
            xmlWriter.WriteAttributeString("Format", _format.ToString());
            xmlWriter.WriteEndElement();
        }

        ///<summary>
        ///Initialiales a new instance of a <see cref="CardFlags"/> class.
        ///</summary>
        ///<param name="obj"><see cref="CardFlags"/> instance to initialize from</param>
        public CardFlags(CardFlags obj)
        {
            if (obj == null)
            {
                throw new ArgumentNullException("obj", "The specified 'card flags' instance must not be a null reference!");
            }
            // All value-type fields are copied as they are; only the raw data array needs a deep
            // copy.
            _cardInfo = obj._cardInfo;
            _thermalType = obj._thermalType;
            _structure = obj._structure;
            _segmentId = obj._segmentId;
            _manufacturerCategory = obj._manufacturerCategory;
            _manufacturer = obj._manufacturer;
            _format = obj._format;
            // A new array is made so that the clone and the source do not share byte storage. This
            // line throws if the source's raw data is null.
            _rawData = new byte [obj._rawData.Length];
            Array.Copy (obj._rawData, _rawData, obj._rawData.Length);
        }

        ///<summary>
        ///Returns a clone of the current instance.
        ///</summary>
        ///<returns>a fully initialized instance of <see cref="System.Object"/></returns>
        public Object Clone()
        {
            // Clone delegates to the copy constructor, so the clone holds its own copy of the raw
            // data.
            return new CardFlags(this);
        }

        #endregion
    }
}
