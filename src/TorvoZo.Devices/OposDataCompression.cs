using System;
using System.Text;
using System.Collections.Generic;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Provides helper method to compress data as required by OPOS.
	/// </summary>
	public sealed class OposDataCompression
	{
		#region Constructor
		/// <summary>
		/// Special case constructor. No instances are allowed.
		/// </summary>
		private OposDataCompression()
		{
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Compress the logo bitmap as described <see href="https://www.posforum.org/downloads/specs.htm">here</see>.
		/// </summary>
		/// <param name="logo">The uncompressed logo bitmap.</param>
		/// <returns>The compressed bitmap with leading size and trailing checksum.</returns>
		public static byte[] CompressLogo(byte[] logo)
		{
			if (logo == null)
			{
				throw new ArgumentNullException("logo");
			}
			// The first byte seeds the run, so empty input is refused.
			if (logo.Length == 0)
			{
				throw new ArgumentException("logo.Length");
			}

			List<byte> result = new List<byte>(logo.Length);

			// Allow 2 bytes for the Length (nInput).
			result.Add(0);
			result.Add(0);

			List<byte> singles = new List<byte>();
			// read next byte while iterate bitmap
			int count = 1;
			byte current = logo[0];
			byte next = logo[0];
			for(int i = 1; i < logo.Length; i++)
			{
				next = logo[i];
				// Runs are cut at 127 bytes, so a run from this loop always fits one repeat block.
				if ((next != current) || count == 127)
				{
					if (count > 1)
					{
						// found repetitions
						if (singles.Count > 0)
						{
							// Pending literals are flushed before the run to keep input order.
							MoveSingles(result, singles);
							singles.Clear();
						}
						MoveRepeated(result, current, count);
					}
					else
					{
						// nothing found - add single byte to collection
						singles.Add(current);
					}

					current = next;
					count = 1;
				}
				else
				{
					count++;
				}
			}
			// The last run or single byte is still pending here, and next holds it, even for a
			// one-byte logo. Example: {5,5,5,7} gives 00 04 82 05 00 07 plus the checksum.
			if (count > 1)
			{
				// found repetitions
				if (singles.Count > 0)
				{
					MoveSingles(result, singles);
					singles.Clear();
				}
				MoveRepeated(result, next, count);
			}
			else
			{
				// nothing found - add single byte to collection
				singles.Add(next);
				MoveSingles(result, singles);
			}

			// get size of data (nInput) and place it at the beginning of array
			short size = (short)(result.Count - 2);
			byte[] sizeBuffer = BitConverter.GetBytes(size);
			// BitConverter is little-endian on the usual hosts, so the swap writes the high byte
			// first.
			result[0] = sizeBuffer[1];
			result[1] = sizeBuffer[0];

			// calculate checksum over current bitmap. that checksum is appended to the end of bitmap
			byte checksum = DeviceHelper.CalculateChecksum(result.ToArray(), 0, result.Count);
			result.Add(checksum);

			return result.ToArray();
		}

		/// <summary>
		/// Moves repeated bytes (byte) count times into the result (8-bit repeats).
		/// </summary>
		/// <param name="result">The result bitmap.</param>
		/// <param name="repeated">Byte which shall be repeated.</param>
		/// <param name="repeatCount">Count of repetitions.</param>
		private static void MoveRepeated(List<byte> result, byte repeated, int repeatCount)
		{
			if (repeatCount == 0)
			{
				throw new ArgumentException("count of single bytes must not be 0!");
			}

			// E.g. 300 repeats give two 255 blocks, then 0xAB for the remaining 44 (44-1 = 0x2B,
			// with bit 7 set).
			int count128 = repeatCount / 128;
			for(int i = 0; i < count128; i++)
			{
				result.Add(255);
				result.Add(repeated);
			}

			// rest
			int rest = repeatCount - (count128 * 128);
			if (rest > 0)
			{
				result.Add((byte)(128 | (byte)(rest-1)));
				result.Add(repeated);
			}
		}
		/// <summary>
		/// Moves single bytes (bytes) as a block - up to 128 bytes per block- into the result.
		/// </summary>
		/// <param name="result">The result bitmap.</param>
		/// <param name="singles">Collection of single bytes.</param>
		private static void MoveSingles(List<byte> result, List<byte> singles)
		{
			if (singles.Count == 0)
			{
				throw new ArgumentException("count of single bytes must not be 0!");
			}

			// Literals go out in blocks of up to 128, each led by count-1. E.g. 130 singles give
			// 0x7F plus 128 bytes, then 0x01 plus 2 bytes.
			int count128 = singles.Count / 128;
			for(int i = 0; i < count128; i++)
			{
				result.Add(127);
				for(int k = 0; k < 128; k++)
				{
					result.Add(singles[(i * 128) + k]);
				}
			}

			// rest
			int rest = singles.Count - (count128 * 128);
			if (rest > 0)
			{
				result.Add((byte)(rest-1));
				for(int k = 0; k < rest; k++)
				{
					result.Add(singles[(count128 * 128) + k]);
				}
			}
		}
		#endregion
	}
}
