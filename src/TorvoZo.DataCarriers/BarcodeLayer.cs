#define CODE_ANALYSIS

using System.Drawing;
using TorvoZo.Common.Identifications;
using System.Diagnostics.CodeAnalysis;
using System;
using System.Text;
using System.Globalization;
using System.Xml.Serialization;
using System.Xml;


namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// Barcode layer support
	/// </summary>
	[Serializable]
	public class BarcodeLayer : Layer, ICloneable
	{
		#region constructors and init methods

		/// <summary>
		/// default-constructor
		/// </summary>
		public BarcodeLayer() {
		}

		/// <summary>
		/// as initialisation constructor
		/// </summary>
		public BarcodeLayer(LayerAction layerAction) {
            this.LayerAction = layerAction;
		}

		/// <summary>
		/// as initialisation constructor
		/// </summary>
		public BarcodeLayer(LayerAction layerAction, BarcodeSymbology symbology, byte[] data, BarcodePosition writePosition)
		{
			this.LayerAction = layerAction;
			this._barcodeSymbology = symbology;
			// The data array is stored by reference, without a null check.
			this._barcodeData = data;
			this._writePosition = writePosition;
		}

		/// <summary>
		/// copy-constructor
		/// </summary>
		public BarcodeLayer(BarcodeLayer obj) : base(obj) {
			if (obj == null) throw new ArgumentNullException("obj", @"specified object must not be a null reference!");
			this._barcodeSymbology = obj._barcodeSymbology;
			this._xPosition = obj._xPosition;
			this._yPosition = obj._yPosition;
			// The data array is cloned, not shared; a null array in the source would throw here.
			this._barcodeData = (byte[])obj._barcodeData.Clone();
			this._readDirection = obj._readDirection;
			this._readHeight = obj._readHeight;
			this._readSide = obj._readSide;
			this._readErrorCode = obj._readErrorCode;

			// The write position is copied only when it is set, so a copied layer without one also
			// has none.
			if (obj._writePosition != null) {
				this._writePosition = (BarcodePosition)obj._writePosition.Clone();
			}
		}

        /// <summary>
        /// as initialisation constructor
        /// </summary>
        /// <param name="layerAction">defined layer action</param>
        /// <param name="symbology">barcode symbology</param>
        /// <param name="xPosition">x-position of barcode on ticket</param>
        /// <param name="yPosition">y-position of barcode on ticket</param>
        /// <param name="readHeight">height of barcode</param>
        /// <param name="readDirection">direction (per definition used in ready direction)</param>
        /// <param name="readSide">read side</param>
        /// <param name="readErrorCode">error code (assoziated with read command code)</param>
        /// <param name="data">barcode data</param>
		public BarcodeLayer(LayerAction layerAction, BarcodeSymbology symbology, int xPosition, int yPosition, int readHeight, BarcodeDirection readDirection, TicketSide readSide, int readErrorCode, byte[] data)
		{
			if (data == null) throw new ArgumentNullException("data");

			this.LayerAction = layerAction;
			this._barcodeSymbology = symbology;
			this._barcodeData = data;
			this._xPosition = xPosition;
			this._yPosition = yPosition;
			this._readHeight = readHeight;
			this._readDirection = readDirection;
			this._readSide = readSide;
			this._readErrorCode = readErrorCode;
		}

		#endregion

		#region ICloneable implementation

		/// <summary>
		/// explixit implemented ICloneable
		/// </summary>
		/// <returns>a new object containing the deep copied structure</returns>
		object ICloneable.Clone() {
			return new BarcodeLayer(this);
		}

		/// <summary>
		/// clones this instance
		/// </summary>
		/// <returns>a new object containing the deep copied structure</returns>
		public override object Clone() {
			return new BarcodeLayer(this);
		}

		#endregion ICloneable members

		#region XML serialization properties

        protected override void XmlContents(XmlWriter xmlWriter) {
			if (xmlWriter == null) throw new ArgumentNullException("xmlWriter");

			// get base implementation of this method
			base.XmlContents(xmlWriter);

			// attribute barcode type
			xmlWriter.WriteAttributeString("T", this.BarcodeSymbology.ToString());

			// attribute barcode read side
			xmlWriter.WriteAttributeString("S", this.ReadSide.ToString());

			// attribute barcode read direction
			xmlWriter.WriteAttributeString("D", this.ReadDirection.ToString());

			// position x
			xmlWriter.WriteAttributeString("X", this.ReadPosition.X.ToString(CultureInfo.InvariantCulture));

			// position y
			xmlWriter.WriteAttributeString("Y", this.ReadPosition.Y.ToString(CultureInfo.InvariantCulture));

			// read height
			xmlWriter.WriteAttributeString("H", this.ReadHeight.ToString(CultureInfo.InvariantCulture));

			// data
			if (this.GetData().Length > 0) {
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				// Interleaved2of5 data is written as ASCII text; every other symbology is written
				// as spaced two-digit hex, for example "31 32 ".
				if (this.BarcodeSymbology==BarcodeSymbology.Interleaved2Of5) {
					// for M10 to interpret barcode data as "ASCII" values
					sb.Append(Encoding.ASCII.GetString(this.GetData()));
				} else {
					// default: special as hex
					foreach (byte val in this.GetData()) {
						sb.Append(string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", val));
					}
				}
					
				xmlWriter.WriteString(sb.ToString());
			}
		}
		#endregion XML serialization properties

		#region public members

        /// <summary>
        /// barcode writing definition
        /// </summary>
        public BarcodePosition WritePosition {
			get {
				return this._writePosition;
			}
			set {
				if (value == null) throw new ArgumentNullException("value");
				this._writePosition = value;
			}
		}

		/// <summary>
		/// Bar code type
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId="Symbology")]
		public BarcodeSymbology BarcodeSymbology
		{
			get {
				return this._barcodeSymbology;
			}
			set {
				this._barcodeSymbology = value;
			}
		}

		/// <summary>
		/// read error code
		/// </summary>
		public int ReadError
		{
			get {
				return this._readErrorCode;
			}
			set {
				this._readErrorCode = value;
			}
		}

		/// <summary>
		/// barcode binary data
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods"), XmlAttribute(DataType = "hexBinary")]
		public byte[] Data
		{
			get
			{
				return this._barcodeData;
			}
			set
			{
				if (value == null) throw new ArgumentNullException("value");
				this._barcodeData = value;
			}
		}

        /// <summary>
        /// barcode binary data
        /// </summary>
        public byte[] GetData()
        {
            return this._barcodeData;
        }

		/// <summary>
		/// read binary data as string
		/// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods")]
        public string ReadData
        {
			get {
				// Bytes above 0x7F do not map to ASCII characters and come back as '?'.
				return Encoding.ASCII.GetString(this._barcodeData);
			}
		}

		/// <summary>
		/// barcode reaqd direction
		/// </summary>
		public BarcodeDirection ReadDirection
		{
			get {
				return this._readDirection;
			}
			set {
				this._readDirection = value;
			}
		}

		/// <summary>
		/// height of barcode
		/// </summary>
		public int ReadHeight
		{
			get {
				return this._readHeight;
			}
			set {
				// Zero is accepted; only negative heights are rejected.
				if (value < 0) throw new ArgumentException("eight of barcode must be greater than 0!", "value");
				this._readHeight = value;
			}
		}

		/// <summary>
		/// reading side
		/// </summary>
		public TicketSide ReadSide
		{
			get {
				return this._readSide;
			}
			set {
				this._readSide = value;
			}
		}

		/// <summary>
		/// returns the position as Point structure
		/// </summary>
		public Point ReadPosition
		{
			get {
				// A new Point is built on each read, so changing the returned value does not move
				// the barcode; assign ReadPosition instead.
				return new Point(this._xPosition, this._yPosition);
			}
			set {
				this._xPosition = value.X;
				this._yPosition = value.Y;
			}
		}

		#endregion

		#region private members

		/// <summary>Bar code symbology</summary>
		private BarcodeSymbology _barcodeSymbology;

		/// <summary>barcodedata</summary>
		private byte[] _barcodeData = new byte[0];

		/// <summary>barcode horizontal position</summary>
		private int _xPosition;

		/// <summary>barcode vertical position</summary>
		private int _yPosition;

		/// <summary>barcode height</summary>
		private int _readHeight = 100;

		/// <summary>barcode direction</summary>
		private BarcodeDirection _readDirection;

		/// <summary>barcode read side</summary>
		private TicketSide _readSide;

		/// <summary>error code from translation</summary>
		private int _readErrorCode;

		/// <summary>barcode write position</summary>
		private BarcodePosition _writePosition;

		#endregion
	}
}
