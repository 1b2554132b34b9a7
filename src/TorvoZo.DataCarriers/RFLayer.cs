/*
 * Represents one RF chip layer with layer, application and company numbers, an expiry date, an
 * invalidated flag and two bit arrays for fixed and variable data. The constructors fill these
 * from BitArrays or from byte arrays trimmed to a bit count, and the copy constructor, reached by
 * both Clone methods, duplicates the bit arrays. Byte and string accessors convert the bit data
 * both ways. The string form, one '0' or '1' per bit, is what keeps an exact bit length through
 * serialization. XmlContents writes the numbers as attributes and both data blocks as hex bytes.
 */
using System;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Collections;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.DataCarriers {
    [Serializable]
    public class RFLayer : Layer, ICloneable {
        #region Member Variables
        /// <summary>
        /// Defaults give an unexpired layer with empty data: expiry is DateTime.MaxValue and both
        /// bit arrays have zero length.
        /// </summary>
        private bool _invalidated = false;
        private int _companyNumber = 0;
        private int _applicationNumber = 0;
        private int _layerNumber = 0;
        private BitArray _fixedData = new BitArray(0);
        private BitArray _variableData = new BitArray(0);
        private DateTime _expiryDate = DateTime.MaxValue;
        private bool _dataContainsExpiryDate = true;
        #endregion

        #region Constructors and Destructor
        /// <summary>
        /// Leaves every field at its default; data can be filled in later through the setters.
        /// </summary>
        public RFLayer() { }

        [Obsolete("Do not use any more!")]
        public RFLayer(LayerAction layerAction, int layerNumber, int applicationNumber, int companyNumber, DateTime expiryDate, bool invalidated) {
            // The old constructor leaves both bit arrays empty and the expiry flag true.
            this.LayerAction = layerAction;

            _layerNumber = layerNumber;
            _applicationNumber = applicationNumber;
            _companyNumber = companyNumber;
            _expiryDate = expiryDate;
            _invalidated = invalidated;
        }

        /// <summary>
        /// Both arrays are stored by reference, not copied, so the caller's later changes show up
        /// in this layer.
        /// </summary>
        public RFLayer(LayerAction layerAction, int layerNumber, int applicationNumber, int companyNumber, DateTime expiryDate, BitArray fixedData, BitArray variableData, bool dataContainsExpiryDate) {
            if (fixedData == null)
                throw new ArgumentNullException("fixedData", "fixed data must not be null");

            if (variableData == null)
                throw new ArgumentNullException("variableData", "variable data must not be null");

            this.LayerAction = layerAction;
            
            _layerNumber = layerNumber;
            _applicationNumber = applicationNumber;
            _companyNumber = companyNumber;
            _fixedData = fixedData;
            _variableData = variableData;
            _expiryDate = expiryDate;
            _dataContainsExpiryDate = dataContainsExpiryDate;
        }

        /// <param name="fixedData">fixed data bytes</param>
        /// <param name="bitCountFixedData">amount of bits of fixed data</param>
        /// <param name="variableData">variable data bytes</param>
        /// <param name="bitCountVariableData">amount of bits of variable data</param>
        public RFLayer(LayerAction layerAction, int layerNumber, int applicationNumber, int companyNumber, 
                DateTime expiryDate, byte[] fixedData, int bitCountFixedData, byte[] variableData, int bitCountVariableData, 
                bool dataContainsExpiryDate) {
            if (fixedData == null)
                throw new ArgumentNullException("fixedData", "fixed data must not be null");

            if (variableData == null)
                throw new ArgumentNullException("variableData", "variable data must not be null");

            this.LayerAction = layerAction;

            _layerNumber = layerNumber;
            _applicationNumber = applicationNumber;
            _companyNumber = companyNumber;
            // The byte array gives eight bits per byte, and setting Length then trims or pads with
            // false bits. For example 3 bytes with a bit count of 20 give 24 bits cut to 20.
            _fixedData = new BitArray(fixedData);
            _fixedData.Length = bitCountFixedData;
            _variableData = new BitArray(variableData);
            _variableData.Length = bitCountVariableData;
            _expiryDate = expiryDate;
            _dataContainsExpiryDate = dataContainsExpiryDate;
        }

        // copy constructor
        public RFLayer(RFLayer obj)
            : base(obj) {
            // All scalar fields are copied directly; LayerAction is not set here, so copying it is
            // left to the base Layer copy constructor.
            if (obj == null)
                throw new ArgumentNullException("obj", "specified object must not be a null reference!");

            _layerNumber = obj._layerNumber;
            _applicationNumber = obj._applicationNumber;
            _companyNumber = obj._companyNumber;
            _expiryDate = obj._expiryDate;
            _invalidated = obj._invalidated;
            _dataContainsExpiryDate = obj._dataContainsExpiryDate;

            // The bit arrays are cloned so the copy and the original never share bit storage.
            _fixedData = (BitArray)obj._fixedData.Clone();
            _variableData = (BitArray)obj._variableData.Clone();
        }

        /// <summary>
        /// create an exact copy of 'this' instance
        /// </summary>
        public override object Clone() {
            // Both Clone methods return the same deep copy through the copy constructor.
            return new RFLayer(this);
        }
        
        #region ICloneable Members

        object ICloneable.Clone() {
            return new RFLayer(this);
        }
        #endregion
        #endregion

        #region Properties
        public int LayerNumber {
            get { return _layerNumber; }
            set { _layerNumber = value; }
        }

        public int ApplicationNumber {
            get { return _applicationNumber; }
            set { _applicationNumber = value; }
        }

        public int CompanyNumber {
            get { return _companyNumber; }
            set { _companyNumber = value; }
        }

        public DateTime ExpiryDate {
            get { return _expiryDate; }
            set { _expiryDate = value; }
        }

        public bool Invalidated {
            get { return _invalidated; }
            set { _invalidated = value; }
        }

        public bool DataContainExpiryDate {
            get { return _dataContainsExpiryDate; }
            set { _dataContainsExpiryDate = value; }
        }

        #region FIXED DATA (serializable)
        public byte[] GetData() {
            // Rounds up to whole bytes: 20 bits need 3 bytes, and the unused high bits of the last
            // byte stay 0. Zero bits give an empty array.
            int dataByteCount = (int)Math.Ceiling(_fixedData.Length / (float)8);
            byte[] dataArray = new byte[dataByteCount];
            _fixedData.CopyTo(dataArray, 0);
            return dataArray;
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetData(byte[] newData) {
            if (newData == null)
                throw new ArgumentNullException("newData", "fixed data must not be null");

            // The new length is 8 times the byte count; use the overload with a bit count to trim
            // it.
            _fixedData = new BitArray(newData);
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetData(byte[] newData, int dataBitCount) {
            // The order matters: the bit array is replaced first, and only then is it cut or
            // padded to the bit count.
            SetData(newData);
            _fixedData.Length = dataBitCount;
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetData(BitArray newData) {
            if (newData == null)
                throw new ArgumentNullException("newData", "fixed data must not be null");

            // Stored by reference, and DataBits returns this same instance, so edits through
            // either are live.
            _fixedData = newData;
        }
        
        [XmlIgnore()]
        public BitArray DataBits {
            get { return _fixedData; }
        }

        public string DataBitsAsString {
            // A string keeps the exact bit count, which a byte array cannot.
            get { return BitArrayToString(_fixedData); }
            // Any character other than '1' becomes a 0 bit, so "1x1" gives bits 1,0,1.
            set { _fixedData = BitArrayFromString(value); }
        }
        #endregion

        #region VARIABLE DATA (serializable)
        public byte[] GetVariableData() {
            // Same rounding as GetData, applied to the variable block.
            int dataByteCount = (int)Math.Ceiling(_variableData.Length / (float)8);
            byte[] dataArray = new byte[dataByteCount];
            _variableData.CopyTo(dataArray, 0);
            return dataArray;
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetVariableData(byte[] newData) {
            if (newData == null)
                throw new ArgumentNullException("newData", "variable data must not be null");

            // Length becomes 8 times the byte count.
            _variableData = new BitArray(newData);
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetVariableData(byte[] newData, int dataBitCount) {
            // Replace first, then set the exact bit length.
            SetVariableData(newData);
            _variableData.Length = dataBitCount;
        }

        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
        public void SetVariableData(BitArray newData) {
            if (newData == null)
                throw new ArgumentNullException("newData", "variable data must not be null");

            // Stored by reference, not copied.
            _variableData = newData;
        }

        [XmlIgnore()]
        public BitArray VariableDataBits {
            get { return _variableData; }
        }

        public string VariableDataBitsAsString {
            // Same '0'/'1' form as DataBitsAsString, for the variable block.
            get { return BitArrayToString(_variableData); }
            set { _variableData = BitArrayFromString(value); }
        }
        #endregion
        #endregion

        #region XML Functions
        protected override void XmlContents(XmlWriter xmlWriter) {
            // input validation
            if (xmlWriter == null)
                throw new ArgumentNullException("xmlWriter");

            // Base attributes are written first, so RF attributes follow them on the same element.
            base.XmlContents(xmlWriter);

            xmlWriter.WriteAttributeString("N", LayerNumber.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xmlWriter.WriteAttributeString("A", ApplicationNumber.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xmlWriter.WriteAttributeString("C", CompanyNumber.ToString(System.Globalization.CultureInfo.InvariantCulture));
            // Uses the invariant culture's short date format, like the numbers above, so output is
            // the same on every machine.
            xmlWriter.WriteAttributeString("E", ExpiryDate.ToString("d", System.Globalization.CultureInfo.InvariantCulture));
            // Written as 1 or 0 rather than True or False.
            xmlWriter.WriteAttributeString("I", Invalidated ? "1" : "0");

            // RF-Layer Data Layer
            xmlWriter.WriteStartElement("Fix");
            // Len gives the true bit count, since the hex bytes below are padded up to whole
            // bytes.
            xmlWriter.WriteAttributeString("Len", _fixedData.Length.ToString(System.Globalization.CultureInfo.InvariantCulture));
            if (_fixedData != null && _fixedData.Length > 0) {
                byte[] bArray = GetData();

                StringBuilder sb = new StringBuilder();
                foreach (byte b in bArray) {
                    // Each byte becomes two uppercase hex digits and a space, so bytes 0x0A and
                    // 0x03 give "0A 03 " with a trailing space.
                    sb.Append(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0,02:X2} ", b));
                }

                xmlWriter.WriteString(sb.ToString());
            }
            xmlWriter.WriteEndElement();


            // VariableDataLayer
            xmlWriter.WriteStartElement("Var");
            // Same layout as Fix, for the variable data.
            xmlWriter.WriteAttributeString("Len", _variableData.Length.ToString(System.Globalization.CultureInfo.InvariantCulture));
            if (_variableData != null && _variableData.Length > 0) {
                byte[] bArray = GetVariableData();

                StringBuilder sb = new StringBuilder();
                foreach (byte b in bArray) {
                    sb.Append(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0,02:X2} ", b));
                }

                xmlWriter.WriteString(sb.ToString());
            }
            xmlWriter.WriteEndElement();
        }
        #endregion

        #region Additional Programm Logic
        private static string BitArrayToString(BitArray bitArray) {
            StringBuilder sb = new StringBuilder();

            // Bit 0 becomes the first character, so the string reads in BitArray index order.
            for (int i = 0; i < bitArray.Count; i++) {
            
                if (bitArray.Get(i) == true)
                    sb.Append("1");
                else
                    sb.Append("0");
            }

            return sb.ToString();
        }

        private static BitArray BitArrayFromString(string bitArrayString) {
            // The array is as long as the string and starts all false; only '1' characters set
            // bits.
            BitArray bitArray = new BitArray(bitArrayString.Length, false);

            for (int i = 0; i < bitArrayString.Length; i++) {
                if(bitArrayString[i] == '1')
                    bitArray.Set(i, true);
            }

            return bitArray;
        }
        #endregion
    }
}
