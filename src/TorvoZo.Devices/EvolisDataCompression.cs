/*
 * Turns a bitmap into byte streams for an Evolis printer. The abstract base only collects bytes in
 * order and hands them out as an array or a hex string. Each subclass does all its encoding in its
 * constructor, so the output is complete once the object exists. The monochrome encoder writes
 * each row either as one fill byte or as a length byte plus the row's bits. The color encoder
 * run-length encodes one color layer, keeping only the top 5 to 7 bits of each value.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591

namespace TorvoZo.Devices
{
    public abstract class EvolisDataCompression
    {
        private List<byte> _data = new List<byte>();

        protected EvolisDataCompression()
        {
        }

        public byte[] GetData()
        {
            return _data.ToArray();
        }

        /// <summary>
        /// Each byte is written in uppercase hex with no zero padding and a trailing space, so 0x0A
        /// followed by 0xFF gives "A FF ".
        /// </summary>
        public string GetDataHexString()
        {
            StringBuilder sb = new StringBuilder();

            foreach (byte b in _data)
            {
                sb.AppendFormat("{0:X} ", b);
            }

            return sb.ToString();
        }

        protected void AddByte(byte value)
        {
            _data.Add(value);
        }

        /// <summary>
        /// The cast keeps only the low 8 bits in the default unchecked context, so 300 is stored as
        /// 44.
        /// </summary>
        protected void AddByte(int value)
        {
            AddByte((byte)value);
        }

        protected void Add(byte[] values)
        {
            foreach (byte b in values)
            {
                AddByte(b);
            }
        }
    }


    public class EvolisMonochromeDataCompression : EvolisDataCompression
    {
        public EvolisMonochromeDataCompression(Bitmap bitmap, bool compress)
        {
            BitArray bits = EvolisPrinter.GetLayoutBits(bitmap);

            // Uncompressed mode writes the bit data of the whole layout as it is, with no per-row
            // framing.
            if (compress == false)
            {
                Add(bits.Data);
            }
            else
            {
                for (int y = 0; y < bitmap.Height; y++)
                {
                    // Each row occupies bitmap.Width consecutive bits in the layout, starting at
                    // this offset.
                    int offset = y * bitmap.Width;

                    bool firstBit = false;
                    bool previousBit;

                    bool allOfSameValue = false;

                    previousBit = bits.IsBitSet(offset);

                    for (int x = 1; x < bitmap.Width; x++)
                    {
                        firstBit = bits.IsBitSet(x + offset);

                        if (firstBit != previousBit)
                        {
                            break;
                        }

                        previousBit = firstBit;
                    }
                    // After the scan, firstBit equals previousBit only if no change was found. For
                    // example, a row of width 16 that is all black ends with both true and is
                    // written as the single byte 255.
                    allOfSameValue = (firstBit == previousBit);

                    if (allOfSameValue)
                    {
                        // (byte)0 if first bit is 0(white) or 
                        // (byte)255 if first bit is 1 (black)
                        AddByte(firstBit ? (byte)255 : (byte)0);
                    }
                    else
                    {
                        // Mixed rows are written as a byte count followed by that many data bytes
                        // for the row.
                        BitArray line = bits.GetDataBits(offset, bitmap.Width);

                        AddByte(line.Data.Length);
                        Add(line.Data);
                    }
                }
            }
        }

        public EvolisMonochromeDataCompression(Bitmap bitmap)
            : this(bitmap, true)
        {
        }
    }

    public class EvolisColorDataCompression : EvolisDataCompression
    {
        private int _dataBits = 5;

        private void AddValue(byte value)
        {
            // Drops the low bits so only the top _dataBits remain; with 5 bits, 0xFF becomes 31
            // and 0x08 becomes 1.
            AddByte(value >> (8 - _dataBits));
        }

        private void AddValue(byte value, int count)
        {
            value = (byte)(value >> (8 - _dataBits));  // remove unused bits 

            // Splits the run length into a low byte, sent after the value, and a high part folded
            // into the value byte. High part 1 sets bit _dataBits; high part 2 sets 0x60 and is
            // allowed only with 5 data bits. Example with 5 bits and count 300: the low byte is
            // 44, the high part is 1, and the value byte gets 0x20.
            byte lowerCount = (byte)(count & 0xFF);
            int higherCount = ((count & ~0xFF) / 0x100);

            switch (higherCount)
            {
                case 0:
                    break;

                case 1:
                    if (_dataBits > 6)
                    {
                        throw new ArgumentException("Invalid value", "count");
                    }
                    value |= (byte)(1 << _dataBits);
                    break;

                case 2:
                    if (_dataBits > 5)
                    {
                        throw new ArgumentException("Invalid value", "count");
                    }
                    value |= 0x60;
                    break;

                default:
                    throw new ArgumentException("Invalid value", "count");
            }

            AddByte(value);
            AddByte(lowerCount);
        }

        public EvolisColorDataCompression(Bitmap bitmap, KnownColor color, int colorBitsPerPixel)
        {
            if (colorBitsPerPixel < 5 || colorBitsPerPixel > 7)
            {
                throw new ArgumentException("value must be between 5 and 7", "colorBitsPerPixel");
            }

            _dataBits = colorBitsPerPixel;

            byte[] rgbData = EvolisPrinter.GetColorLayerBytes(color, bitmap);

            // Sets the longest run tail per bit depth so that the run length i + 1 fits the
            // high-part encoding: 766 for 5 bits (count up to 767, high part 2), 510 for 6 bits
            // and 254 for 7 bits.
            int max_count = 0xFF + 0x100 * (7 - colorBitsPerPixel) - 1;

            int pos = 0;

            while (pos < rgbData.Length)
            {
                byte value = rgbData[pos++];
                int i = 0;

                // Also stops the lookahead from running past the end of the layer.
                max_count = Math.Min(max_count, rgbData.Length - pos);

                for (; i < max_count; i++)
                {
                    if (rgbData[pos + i] != value)
                    {
                        break;
                    }
                }

                // we already have one character...
                if (i > 0)
                {
                    // Emits a run as a value plus a count covering the current byte and the i
                    // equal bytes after it. For example, layer bytes 10,10,10,20 with 5 bits give
                    // value 1 with count 3, then 20 alone as 2.
                    AddValue(value, i + 1);
                    pos += i;
                }
                else
                {
                    // A byte with no equal neighbour is written alone, with no count byte.
                    AddValue(value);
                }
            }
        }
    }
}
