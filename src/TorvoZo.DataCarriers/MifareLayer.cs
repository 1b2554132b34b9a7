#define CODE_ANALYSIS

using System.Diagnostics.CodeAnalysis;
using System.Collections;
using System;
using System.Globalization;
using System.Text;
using System.Xml.Serialization;
using System.Xml;

namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// Mifare-10 layer structure
	/// </summary>
	[Serializable]
	public class MifareLayer : Layer, ICloneable
	{
		#region constructors and init methods

		/// <summary>
		/// default constructor
		/// </summary>
		public MifareLayer()
		{ }

		/// <summary>
		/// construct Mifare layer: using BitArray
		/// </summary>
		/// <param name="layerAction">action to perform</param>
		/// <param name="layerNumber">defined layer number</param>
		/// <param name="applicationNumber">application number</param>
		/// <param name="companyNumber">company number</param>
		/// <param name="fixedData">fixed data stored as bit array</param>
		public MifareLayer(LayerAction layerAction, int layerNumber, int applicationNumber, int companyNumber, BitArray fixedData)
		{
			if (fixedData == null) throw new ArgumentNullException("fixedData", "fixed data must not be null");

			this.LayerAction = layerAction;
			this._layerNumber = layerNumber;
			this._applicationNumber = applicationNumber;
			this._companyNumber = companyNumber;
			// The BitArray is stored by reference, so the caller shares it with this layer.
			this._fixedData = fixedData;
		}

		/// <summary>
		/// construct Mifare layer: using byte array with specified bit length
		/// </summary>
		/// <param name="layerAction">action to perform</param>
		/// <param name="layerNumber">defined layer number</param>
		/// <param name="applicationNumber">application number</param>
		/// <param name="companyNumber">company number</param>
		/// <param name="fixedData">fixed data stored as byte array</param>
		/// <param name="fixedDataBitSize">size of fixed data in bits</param>
		public MifareLayer(LayerAction layerAction, int layerNumber, int applicationNumber, int companyNumber, byte[] fixedData, int fixedDataBitSize)
		{
			if (fixedData == null) throw new ArgumentNullException("fixedData", "fixed data must not be null");

			LayerAction = layerAction;
			this._layerNumber = layerNumber;
			this._applicationNumber = applicationNumber;
			this._companyNumber = companyNumber;
			this._fixedData = new BitArray(fixedData);
			// Setting Length trims extra bits or pads with false bits; for example, 2 bytes with a
			// size of 12 keep the first 12 of the 16 bits.
			this._fixedData.Length = fixedDataBitSize;
		}

		/// <summary>
		/// copy-constructor
		/// </summary>
		/// <param name="obj">object to be copied</param>
		public MifareLayer(MifareLayer obj)
			: base(obj)
		{
			if (obj == null) throw new ArgumentNullException("obj", @"specified object must not be a null reference!");

			this._layerNumber = obj._layerNumber;
			this._applicationNumber = obj._applicationNumber;
			this._companyNumber = obj._companyNumber;
			// Cloning gives the copy its own bits, so changes to one layer do not affect the
			// other.
			this._fixedData = (BitArray)obj._fixedData.Clone();
		}

		#endregion

		#region ICloneable implementation

		/// <summary>
		/// explicit ICloneable implementation
		/// </summary>
		/// <returns></returns>
		object ICloneable.Clone()
		{
			return new MifareLayer(this);
		}

		/// <summary>
		/// clone
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			return new MifareLayer(this);
		}

		#endregion

		#region layer specific properties

		/// <summary>
		/// layer number (0...63)
		/// </summary>
		public int LayerNumber
		{
			get
			{
				return this._layerNumber;
			}
			set
			{
				this._layerNumber = value;
			}
		}

		/// <summary>
		/// application number (0...3)
		/// </summary>
		public int ApplicationNumber
		{
			get
			{
				return this._applicationNumber;
			}
			set
			{
				this._applicationNumber = value;
			}
		}

		/// <summary>
		/// company number (0...255)
		/// </summary>
		public int CompanyNumber
		{
			get
			{
				return this._companyNumber;
			}
			set
			{
				this._companyNumber = value;
			}
		}

		/// <summary>
		/// delivers Mifare data
		/// </summary>
		/// <returns></returns>
		public byte[] GetData()
		{
			// The size rounds up to whole bytes; for example, 12 bits need 2 bytes, with the
			// unused high bits of the last byte left as zero.
			int byteArrayLength = (int)Math.Ceiling((float)this._fixedData.Length / 8);
			byte[] b = new byte[byteArrayLength];
			this._fixedData.CopyTo(b, 0);
			return b;
		}

		/// <summary>
		/// set new Mifare data
		/// </summary>
		/// <param name="newData">new fixed data</param>
		[SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
		public void SetData(byte[] newData)
		{
			if (newData == null) throw new ArgumentNullException("newData", @"fixed data must not be null");
			// Without a bit count, the length is the whole array: 8 bits for each byte.
			this._fixedData = new BitArray(newData);
		}

		/// <summary>
		/// set new Mifare data
		/// </summary>
		/// <param name="newData">new fixed data</param>
		/// <param name="dataBitCount">number of bits to be updated</param>
		[SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
		public void SetData(byte[] newData, int dataBitCount)
		{
			this.SetData(newData);
			// The bit length is set after the whole array has been loaded, so the data is trimmed
			// or padded to exactly dataBitCount bits.
			this._fixedData.Length = dataBitCount;
		}

		/// <summary>
		/// set new Mifare data
		/// </summary>
		/// <param name="newData">new fixed data</param>
		[SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
		public void SetData(BitArray newData)
		{
			if (newData == null) throw new ArgumentNullException("newData", @"fixed data must not be null");
			// Stored by reference, unlike the byte-array overloads, which build a new BitArray.
			this._fixedData = newData;
		}

		/// <summary>
		/// XML-Serializer Access: read fixed data as bit array
		/// </summary>
		[XmlIgnore()]
		public BitArray DataBits
		{
			get
			{
				return this._fixedData;
			}
		}

		/// <summary>
		/// XML-Serializer Access: read fixed data as string array
		/// </summary>
		public string DataBitsAsString
		{
			get
			{
				return MifareLayer.BitArrayToString(this._fixedData);
			}
			set
			{
				// Any character other than '1' is read as a false bit, and the string length sets
				// the bit count.
				this._fixedData = MifareLayer.BitArrayFromString(value);
			}
		}

		#endregion

		#region XML serialization properties

		protected override void XmlContents(XmlWriter xmlWriter)
		{
			if(xmlWriter == null) throw new ArgumentNullException("xmlWriter");

			// get base implementation of this method
			base.XmlContents(xmlWriter);

			// layer number
			xmlWriter.WriteAttributeString("N", this.LayerNumber.ToString(CultureInfo.InvariantCulture));

			// application number
			xmlWriter.WriteAttributeString("A", this.ApplicationNumber.ToString(CultureInfo.InvariantCulture));

			// company number
			xmlWriter.WriteAttributeString("C", this.CompanyNumber.ToString(CultureInfo.InvariantCulture));

			// fixed data
			xmlWriter.WriteStartElement("Data");
			// Len counts bits here, not bytes as in the other layers; for example, 12 bits give
			// Len="12" and two hex bytes.
			xmlWriter.WriteAttributeString("Len", this._fixedData.Length.ToString(CultureInfo.InvariantCulture));
			if ((this._fixedData != null) && (this._fixedData.Length > 0))
			{
				byte[] fixedData = this.GetData();
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (byte val in fixedData)
				{
					sb.Append(string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", val));
				}

				xmlWriter.WriteString(sb.ToString());
			}
			xmlWriter.WriteEndElement();
		}
		#endregion XML serialization properties

		#region private members

		/// <summary>layer number</summary>
		private int _layerNumber;

		/// <summary>application number</summary>
		private int _applicationNumber;

		/// <summary>company number</summary>
		private int _companyNumber;

		/// <summary>fixed data stored in bitarray</summary>
		private BitArray _fixedData = new BitArray(0);

		#endregion

		#region private methods

		/// <summary>
		/// converts BitArray to string
		/// </summary>
		private static string BitArrayToString(BitArray bitArray)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			// Bit 0 comes first, so "100" means only the lowest bit is set.
			for (int i = 0; i < bitArray.Count; i++)
			{
				if (bitArray.Get(i)) {
					sb.Append("1");
				} else {
					sb.Append("0");
				}
			}
			return sb.ToString();
		}

		/// <summary>
		/// converts theBitArray string to bit array
		/// </summary>
		/// <param name="bitArrayString">write "0" or "1" epending on bit value</param>
		/// <returns></returns>
		private static BitArray BitArrayFromString(string bitArrayString)
		{
			BitArray b = new BitArray(bitArrayString.Length, false);
			for(int i=0; i < bitArrayString.Length; i++) {
				if (bitArrayString[i]=='1') {
					b.Set(i, true);
				}
			}
			return b;
		}

		#endregion
	}
}
