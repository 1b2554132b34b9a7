using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Array of bits packed into bytes, most significant bit first.
	/// </summary>
	public class BitArray
	{
		/// <summary>
		/// Array for byte data.
		/// </summary>
		private byte[] _data;
		/// <summary>
		/// Actual bit to set, index based.
		/// </summary>
		private int _indexBit;
		/// <summary>
		/// Actual byte in array to set, index based.
		/// </summary>
		private int _indexByte;
		/// <summary>
		/// Constructor, need max bits array can hold.
		/// </summary>
		/// <param name="maxBits">Max number of bits.</param>
		public BitArray(int maxBits) 
		{
			// Rounds up to whole bytes, e.g. 10 bits need 2 bytes. All bits start at 0.
			_data = new byte[(maxBits + 7) / 8];
		}
		/// <summary>
		/// Add next bit.
		/// </summary>
		/// <param name="bit">Bitvalue, false=0, true=1.</param>
		public void Add(Boolean bit) 
		{
				// Adding past the allocated bytes throws IndexOutOfRangeException. Bits are only
				// ORed in, so a bit already set stays set.
				if (bit) 
				{
					// Bit 0 of a byte is its most significant bit, so the third bit added (index
					// 2) sets 0x20.
					_data[_indexByte] |= (byte)(1 << (7-_indexBit));
				}
				if (++_indexBit > 7) 
				{ // next byte?
					_indexBit = 0;
					++_indexByte;
				}
		}
		/// <summary>
		/// Access to the array of bytes containing bit values.
		/// </summary>
		public byte[] Data 
		{
			get 
			{
				return _data;
			}
		}
		/// <summary>
		/// Length or size of array in total bits.
		/// </summary>
		public int Length 
		{
			get 
			{
				return (_indexByte * 8) + _indexBit;
			}
			set 
			{
				// Moves the write cursor only; bits past it keep their values. E.g. 10 gives byte
				// 1, bit 2.
				_indexByte = value / 8;
				_indexBit = value % 8;
			}
		}
		/// <summary>
		/// Test indexed bit.
		/// </summary>
		/// <param name="index">Bit position in whole array.</param>
		/// <returns>True when bit is set (1).</returns>
		public bool IsBitSet(int index) 
		{
			// Example: index 9 reads byte 1 with mask 0x40.
			int byteIndex = index / 8;
			int bitIndex = index % 8;
			return (_data[byteIndex] & (1 << (7 - bitIndex))) != 0;
		}
		/// <summary>
		/// Get subset of data bits.
		/// </summary>
		/// <param name="offset">Start offset of sub-array.</param>
		/// <param name="count">Count of bits to include.</param>
		/// <returns>A new bit array holding the selected bits.</returns>
		public BitArray GetDataBits(int offset, int count) 
		{
			// offset may equal Length. count must be positive and offset + count must not exceed
			// Length.
			if (offset < 0 || Length - offset < 0) 
			{
				throw new ArgumentException("param value out of range", "offset");
			}
			if (count <= 0 || offset + count > Length) 
			{
				throw new ArgumentException("param value out of range", "count");
			}
			BitArray bitArray = new BitArray(count);
			for (int n=0; n<count; ++n) 
			{
				bitArray.Add(this.IsBitSet(offset + n));
			}
			return bitArray;
		}
	}
}
