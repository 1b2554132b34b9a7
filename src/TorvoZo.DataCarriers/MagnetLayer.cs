using System;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using TorvoZo.Common.Identifications;

namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// information about MagnetLayer (layer for information on magnetic data carriers)
	/// </summary>
	[Serializable]
	public class MagnetLayer : Layer, ICloneable
	{
		private byte[] _data;

		private MagnetRecordingType _codingType;

		private int _bitDensity;

		private int _errorCode;

		private int _trackNumber;


        public MagnetLayer()
        {
            _data = new byte[]{};
        }

        private MagnetLayer(LayerAction layerAction) : this()
        {
            this.LayerAction = layerAction;
        }

		/// <summary>
		/// Track number 0 is rejected here, but the parameterless constructor and the TrackNumber
		/// setter both allow it.
		/// </summary>
		public MagnetLayer(LayerAction layerAction, int trackNumber, MagnetRecordingType codingType, int bitDensity, byte[] data)
		{
			if (trackNumber == 0)
			{
				throw new ArgumentException("trackNumber");
			}

			if (data == null)
			{
				throw new ArgumentNullException("data");
			}

			LayerAction = layerAction;
			_trackNumber = trackNumber;
			_codingType = codingType;
			_bitDensity = bitDensity;
			_data = data;
		}

		/// <summary>
		/// copy constructor
		/// </summary>
		/// <param name="obj">MagnetLayer object to be copied</param>
		public MagnetLayer(MagnetLayer obj)
			: base(obj)
		{	
			// base(obj) has already thrown for null, so this check is never reached with a null
			// argument.
			if (obj == null)
			{
				throw new ArgumentNullException("obj", "specified object must not be a null reference!");
			}

			_trackNumber = obj._trackNumber;
			_codingType = obj._codingType;
			_bitDensity = obj._bitDensity;
			_errorCode = obj._errorCode;
			// The byte array is cloned so that the copy and the original never share data.
			_data = (byte[]) obj._data.Clone();
		}

        override public object Clone()
		{
			return new MagnetLayer(this);
		}

        object ICloneable.Clone()
        {
            return new MagnetLayer(this);
        }

		/// <summary>
		/// indicating the used coding
		/// </summary>
		public MagnetRecordingType CodingType
		{
			get{return _codingType;}
			set{_codingType = value;}
		}

		/// <summary>
		/// track number what effectively indicates the sensor to be used (e.g. for card type based printers)
		/// </summary>
		public int TrackNumber
		{
			get{return _trackNumber;}
			set { _trackNumber = value;}
		}

		/// <summary>
		/// indicating if an parity error occured
		/// 0 = no error detected
		/// 1 = one wrong bit in the data detected
		/// >1 = serious error
		/// </summary>
		public int ReadError
		{
			get{return _errorCode;}
			set{_errorCode = value;}
		}

		/// <summary>
		/// returns data information of this item (to be used by XML serialization process)
		/// </summary>
        [XmlAttribute(DataType = "hexBinary")]
        [SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods")]
		public byte[] Data
		{
			get{return _data;}
			// Null is refused so that the hex serializer and the XML writer always see an array;
			// an empty array is allowed.
			set
			{
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}

				_data = value;
			}
		}

		/// <summary>
		/// get data information of this item (convenience method to be used within .NET application)
		/// </summary>
		/// <returns>byte[] data</returns>
		public byte[] GetData()
		{
			return _data;
		}
		
		/// <summary>
		/// nominal density in bits per inch
		/// </summary>
		public int BitDensity
		{
			get{return _bitDensity;}
			set{_bitDensity = value;}
		}

		/// <summary>
		/// returns XML instructions for this object to be writte to the given XmlWriter object
		/// </summary>
		/// <param name="xmlWriter">XML object to which the instructions will be written</param>
		protected override void XmlContents(XmlWriter xmlWriter)
		{
			if (xmlWriter == null)
			{
				throw new ArgumentNullException("xmlWriter");
			}

			base.XmlContents (xmlWriter);

			// Numbers are written with the invariant culture so the attributes read the same on
			// every machine locale.
			xmlWriter.WriteAttributeString("N", this.TrackNumber.ToString(CultureInfo.InvariantCulture));
			xmlWriter.WriteAttributeString("T", this.CodingType.ToString());
			xmlWriter.WriteAttributeString("S", this.BitDensity.ToString(CultureInfo.InvariantCulture));
			
			// _data is never null here because every constructor and the Data setter keep it
			// non-null.
			if (this.GetData() != null)
			{
				StringBuilder sb = new StringBuilder();
				// do not write separators between bytes if data is ASCII
				if (CodingType == MagnetRecordingType.ascii)
				{
					// ASCII coding writes the bytes as text; bytes above 127 come out as '?'.
					sb.Append(Encoding.ASCII.GetString(this.GetData()));
				}
				else
				{
					foreach (byte b in this.GetData())
					{
						// Other codings write each byte as two uppercase hex digits followed by a
						// space, so {0x0A, 0xFF} becomes "0A FF " with a trailing space.
						sb.Append(string.Format(CultureInfo.InvariantCulture, "{0,02:X2} ", b));
					}
				}
				
				xmlWriter.WriteString(sb.ToString());
			}
		}
	}
}
