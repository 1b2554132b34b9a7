using System;

using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Model block of a bar code as a part of the physical block layout of a Coxy 70 ticket
	/// including some basic validation
	/// </summary>
	public class Cox70TxBarcodeBlock : PhysicalCardData
	{
		#region architecture
		private byte _blockError = 0;				// error state after read - 0 = no error
		private int _xPos = 0;	
		private int _yPos;
		private Cox70Tx.BarcodeDirection _direction;
		/// <summary>
		/// There is no setter, so Border is always true.
		/// </summary>
		private bool _border = true;
		/// <summary>
		/// There is no setter, so Thickness is always 3.
		/// </summary>
		private byte _lineThickness = 3;
		private int _height;
		private byte[] _blockData = new byte[0];
		#endregion

		#region properties
		public byte       ReadError
			{
			get { return _blockError; }
			set { _blockError = value; }
			}

		public int PositionX
			{
			get { return _xPos; }
			set 
				{
				// Zero is allowed; only negative values are rejected.
				if (value < 0)
					throw new ArgumentException("x-position must not be less than 0", "value");
				_xPos = value;
				}
			}

		public int PositionY
			{
			get { return _yPos; }
			set 
				{
				if (value < 0)
					throw new ArgumentException("y-position must not be less than 0", "value");
				_yPos = value;
				}
			}

		public Cox70Tx.BarcodeDirection Direction
			{
			get { return _direction; }
			set { _direction = value; }
			}

		/// <summary>Specifies whether the bar code shall be surrounded by a box.</summary>
		public bool Border
			{
			get { return _border; }
			}

		/// <summary>Specifies the line thickness of the surrounding box and additional bars at the beginning and at the end of the code.</summary>
		public byte Thickness
			{
			get { return _lineThickness; }
			}

		/// <summary>The height of the bars including additional bars at beginning and end of code.</summary>
		public int Height
			{
			get { return _height; }
			set { _height = value; }
			}

		/// <summary>The reference to the data bytes of the block.</summary>
		public byte[] BlockData
			{
			get { return _blockData; }
			set 
				{
				// Null is rejected, but an empty array is allowed and is the default. The array is
				// stored by reference, so later changes by the caller show up here.
				if (value == null)
					{
					throw new ArgumentNullException("value");
					}
				_blockData = value; 
				}
			}
		#endregion
		}
	}
