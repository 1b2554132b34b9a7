#define CODE_ANALYSIS

using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Xml.Serialization;
using System.Xml;

namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// Free space: travel cards and product cards
	/// </summary>
	[Serializable]
	public class FreeSpaceLayer : Layer, ICloneable
	{
		#region constructors and init methods

		/// <summary>
		/// default constructor
		/// </summary>
		public FreeSpaceLayer()
		{ 
		}

		/// <summary>
		/// as initialization constructor
		/// </summary>
		/// <param name="layerAction">layer action for this layer</param>
		/// <param name="layerNumber">defined layer number</param>
		/// <param name="errorCode">error code</param>
		/// <param name="layerFlags">layer attributes</param>
		/// <param name="directoryFlags">directory attributes in free space</param>
		/// <param name="expiryDate">ticket expiry date</param>
		/// <param name="layerHeaderData">header data</param>
		/// <param name="layerData">binary data for this layer</param>
		[SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId="Flags")]
		public FreeSpaceLayer(LayerAction layerAction, int layerNumber, int errorCode, byte layerFlags, byte directoryFlags, DateTime? expiryDate, byte[] layerHeaderData, byte[] layerData)
		{
			// Both arrays are stored by reference, not copied, so later changes by the caller show
			// through in this layer.
			if (layerHeaderData == null) throw new ArgumentNullException("layerHeaderData", @"layer header data must not be a null reference");
			if (layerData == null) throw new ArgumentNullException("layerData", @"layer data must not be a null reference");

			this.LayerAction = layerAction;
			_layerNumber = layerNumber;
			_errorCode = errorCode;
			_layerFlags = layerFlags;
			_directoryFlags = directoryFlags;
			_layerHeaderData = layerHeaderData;
			_layerData = layerData;

			// Set through the property so the date and its two-byte form stay in step; a null date
			// gives two zero bytes.
			this.ExpiryDate = expiryDate;
		}
		
		/// <summary>
		/// as initialization constructor
		/// </summary>
		/// <param name="layerAction">layer action for this layer</param>
		/// <param name="layerNumber">defined layer number</param>
		/// <param name="errorCode">error code</param>
		/// <param name="layerFlags">layer attributes</param>
		/// <param name="directoryFlags">directory attributes in free space</param>
		/// <param name="expiryDateBytes">ticket expiry date</param>
		/// <param name="layerHeaderData">header data</param>
		/// <param name="layerData">binary data for this layer</param>
        [Obsolete("use constructor with 'Nullable<DateTime>' instead!")]
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId="Flags")]
        [SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId="Bytes")]
        public FreeSpaceLayer(LayerAction layerAction, int layerNumber, int errorCode, byte layerFlags, byte directoryFlags, byte[] expiryDateBytes, byte[] layerHeaderData, byte[] layerData)
		{
			if (expiryDateBytes == null) throw new ArgumentNullException("expiryDateBytes", @"expiry date must not be a null reference");
			// The expiry bytes go through the ExpiryDateBytes setter, which rejects arrays shorter
			// than two bytes and turns a leading 00 00 into "no expiry date".
			if (expiryDateBytes == null) throw new ArgumentNullException("expiryDateBytes", @"expiry date must not be a null reference");
			if (layerHeaderData == null) throw new ArgumentNullException("layerHeaderData", @"layer header data must not be a null reference");
			if (layerData == null) throw new ArgumentNullException("layerData", @"layer data must not be a null reference");

			this.LayerAction = layerAction;
			_layerNumber = layerNumber;
			_errorCode = errorCode;
			_layerFlags = layerFlags;
			_directoryFlags = directoryFlags;
			_layerHeaderData = layerHeaderData;
			_layerData = layerData;

			// Assigned last, after the null checks, so that an array shorter than two bytes throws
			// from the setter once the other fields are already set.
			this.ExpiryDateBytes = expiryDateBytes;
		}

		/// <summary>
		/// copy-constructor
		/// </summary>
		public FreeSpaceLayer(FreeSpaceLayer obj)
			: base(obj)
		{
			// The base copy runs before this check, so a null argument reaches the base
			// constructor first.
			if (obj == null) throw new ArgumentNullException("obj", @"specified object must not be a null reference!");

			this._layerNumber = obj._layerNumber;
			this._errorCode = obj._errorCode;
			this._layerFlags = obj._layerFlags;
			this._directoryFlags = obj._directoryFlags;
			this._expiryDate = obj._expiryDate;
			// The expiry bytes are copied without a null check; the setters never store null, so
			// this holds as long as only they assign the field.
			this._expiryDateBytes = new byte[obj._expiryDateBytes.Length];
			Array.Copy(obj._expiryDateBytes, this._expiryDateBytes, obj._expiryDateBytes.Length);
			// Empty or null source arrays come out as fresh empty arrays, so the copy never shares
			// an array with the original.
			this._layerHeaderData = new byte[0];
			if ((obj._layerHeaderData != null) && (obj._layerHeaderData.Length > 0)) {
				this._layerHeaderData = new byte[obj._layerHeaderData.Length];
				Array.Copy(obj._layerHeaderData, this._layerHeaderData, obj._layerHeaderData.Length);
			}
			this._layerData = new byte[0];
			if ((obj._layerData != null) && (obj._layerData.Length > 0)) {
				this._layerData = new byte[obj._layerData.Length];
				Array.Copy(obj._layerData, this._layerData, obj._layerData.Length);
			}
		}

		#endregion

		#region ICloneable implementation

		/// <summary>
		/// explixit implemented IClone
		/// </summary>
		/// <returns></returns>
		object ICloneable.Clone()
		{
			return new FreeSpaceLayer(this);
		}

		/// <summary>
		/// clones this object
		/// </summary>
		/// <returns>a deep copy of this object</returns>
		public override object Clone()
		{
			return new FreeSpaceLayer(this);
		}

		#endregion ICloneable implementation

		#region layer specific properties

		/// <summary>
		/// number of layer: must be in the range 0..255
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
		/// error code: must be in the range 0..255
		/// </summary>
		public int ErrorCode
		{
			get
			{
				return this._errorCode;
			}
			set
			{
				this._errorCode = value;
			}
		}

		/// <summary>
		/// assoziated layer flags: can consist of multiple flags (binary combination)
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId="Flags")]
		public byte LayerFlags
		{
			get
			{
				return this._layerFlags;
			}
			set
			{
				this._layerFlags = value;
			}
		}

		/// <summary>
		/// assoziated directory flags: can consist of multiple flags (binary combination)
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId="Flags")]
		public byte DirectoryFlags
		{
			get
			{
				return this._directoryFlags;
			}
			set
			{
				this._directoryFlags = value;
			}
		}

		/// <summary>
		/// expiry date bytes
		/// </summary>
		[SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")]
		[XmlAttribute(DataType = "hexBinary")]
		public byte[] ExpiryDateBytes
		{
			get
			{
				return this._expiryDateBytes;
			}
			set
			{
				// The first two bytes decide the meaning: 00 00 means no expiry date, and anything
				// else is decoded into a date.
				if (value == null) throw new ArgumentNullException("value");
				if (value.Length < 2) throw new ArgumentException("length of byte array for expiration date must be at least two bytes", "value");

				// A zero date is always stored as a fresh two-byte array, so a longer all-zero
				// input is not kept.
				if ((value[0] == 0x00) && (value[1] == 0x00)) {
					this._expiryDate = null;
					this._expiryDateBytes = new byte[2];
				} else {
					// Any other value is kept by reference and decoded; bytes after the second are
					// kept in the array as given.
					this._expiryDate = DataCarrierHelper.CreateFreeSpaceDate(value);
					this._expiryDateBytes = value;
				}
			}
		}

		/// <summary>
		/// expiry date
		/// </summary>
		[XmlIgnore()]
		public DateTime? ExpiryDate
		{
			get
			{
				return this._expiryDate;
			}
			set
			{
				if (value != null) {
					// Only the date part is kept; the bytes are built from the value passed in, so
					// the time of day is dropped from the date.
					this._expiryDate = ((DateTime)value).Date;
					this._expiryDateBytes = DataCarrierHelper.CreateFreeSpaceDateBytes((DateTime)value);
				} else {
					this._expiryDate = null;
					this._expiryDateBytes = new byte[2];
				}
			}
		}

		#region header data

		/// <summary>
		/// as XML-Serializer property: header data
		/// </summary>
		[XmlAttribute(DataType = "hexBinary")]
		public byte[] LayerHeaderData
		{
			get
			{
				return this._layerHeaderData;
			}
			set
			{
				if (value == null) throw new ArgumentNullException("value");
				this._layerHeaderData = value;
			}
		}

		/// <summary>
		/// delivers header data from this layer
		/// </summary>
		/// <returns>stored header data</returns>
		public byte[] GetHeaderData()
		{
			return this._layerHeaderData;
		}

		/// <summary>
		/// sets up new header data
		/// </summary>
		/// <param name="newHeaderData">header data for this layer</param>
		[SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
		public void SetHeaderData(byte[] newHeaderData)
		{
			if (newHeaderData == null) throw new ArgumentNullException("newHeaderData", @"layer header data must not be null");
			this._layerHeaderData = newHeaderData;
		}

		#endregion

		#region layer data

		/// <summary>
		/// as XML-Serializer property: layer data
		/// </summary>
		[XmlAttribute(DataType = "hexBinary")]
		public byte[] LayerData
		{
			get
			{
				return this._layerData;
			}
			set
			{
				if (value == null) throw new ArgumentNullException("value");
				this._layerData = value;
			}
		}

		/// <summary>
		/// delivers binary data from this layer
		/// </summary>
		/// <returns>stored layer data</returns>
		public byte[] GetData()
		{
			return this._layerData;
		}

		/// <summary>
		/// replaces the layer data with the specified parameter
		/// </summary>
		/// <param name="newLayerData">new layer data</param>
		[SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
		public void SetData(byte[] newLayerData)
		{
			if (newLayerData == null) throw new ArgumentNullException("newLayerData", @"layer data must not be null");
			this._layerData = newLayerData;
		}

		#endregion

		#endregion

		#region XML serialization properties
		protected override void XmlContents(XmlWriter xmlWriter)
		{
			if(xmlWriter == null) throw new ArgumentNullException("xmlWriter");

			// get base implementation of this method
			base.XmlContents(xmlWriter);

			// layer number
			xmlWriter.WriteAttributeString("N", this._layerNumber.ToString(CultureInfo.InvariantCulture));

			// layer and directory flags
			xmlWriter.WriteAttributeString("L", string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", this._layerFlags));
			xmlWriter.WriteAttributeString("D", string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", this._directoryFlags));

			// expiry date
			if (this._expiryDate!=null) {
				// Like the other attributes, this one uses the invariant culture's short date
				// format, so the text does not depend on the machine's settings.
				xmlWriter.WriteAttributeString("E", ((DateTime)this._expiryDate).ToString("d", CultureInfo.InvariantCulture));
			} else {
				// "00 00" marks a missing date, matching the two zero bytes used in storage.
				xmlWriter.WriteAttributeString("E", "00 00");
			}

			// headerdata
			if ((this._layerHeaderData != null) && (this._layerHeaderData.Length > 0)) {
				xmlWriter.WriteStartElement("Header");
				xmlWriter.WriteAttributeString("Len", this._layerHeaderData.Length.ToString(CultureInfo.InvariantCulture));
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (byte val in this._layerHeaderData) {
					sb.Append(string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", val));
				}
					
				xmlWriter.WriteString(sb.ToString());
				xmlWriter.WriteEndElement();
			}

			// layer data
			xmlWriter.WriteStartElement("Data");
			// Len counts bytes; for example, a 3-byte layer gives Len="3" and the text "01 02 03
			// ".
			xmlWriter.WriteAttributeString("Len", this._layerData.Length.ToString(CultureInfo.InvariantCulture));
			if ((this._layerData != null) && (this._layerData.Length > 0)) {
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				foreach (byte val in this._layerData) {
					sb.Append(string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", val));
				}
					
				xmlWriter.WriteString(sb.ToString());
			}
			xmlWriter.WriteEndElement();
		}
		#endregion XML serialization properties

		#region private members

		/// <summary>number of layer</summary>
		private int _layerNumber = 0;

		/// <summary>error code for this layer</summary>
		private int _errorCode = 0;

		/// <summary>layer flags (assoziated with layer)</summary>
		private byte _layerFlags = 0x00;

		/// <summary>directory flags (assoziated with directory in free space)</summary>
		private byte _directoryFlags = 0x00;

		/// <summary>expiry date</summary>
		private byte[] _expiryDateBytes = new byte[2];

		/// <summary>expiry date</summary>
		private DateTime? _expiryDate = null;

		/// <summary>layer header data</summary>
		private byte[] _layerHeaderData = new byte[0];

		/// <summary>layer data for this layer</summary>
		private byte[] _layerData = new byte[0];

		#endregion private members
	}
}
