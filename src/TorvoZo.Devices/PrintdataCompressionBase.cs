/*
 * Packs black-and-white pixels into bytes and run-length encodes them into the base class buffer.
 * AddBit fills a byte most significant bit first and passes it to Add. Add groups bytes in
 * tmpBuffer behind one header byte: a set high bit marks a run of one repeated byte, a clear one
 * marks literal bytes, and the low seven bits hold the count. WriteTemp flushes a group, Finish
 * flushes the last one, and GetDecompressed reads the buffer back. Reset clears all packing and
 * grouping state.
 */
using System;

namespace TorvoZo.Devices
{
  #region class PrintdataCompressionBase

  public class BWPrintdataCompression : PrintdataCompressionBase
  {
    /// <summary>
    /// Holds one group: a header at index 0 plus at most 127 data bytes, which is why counts stop
    /// at 127.
    /// </summary>
    private readonly byte[] tmpBuffer = new byte[128];

    private int height;

    private int width;

    private int column;

    private byte bitBuffer;

    private int currentBit;

    private int tmpBufferIndex;

    /// <summary>
    /// Example: width 16 and height 8 give (16*8/8 + 16)*2 = 64 bytes for the base buffer.
    /// </summary>
    public BWPrintdataCompression(int width, int height, string cmd)
      : base((width * height / 8 + width) * 2, cmd)
    {
      this.width = width;
      this.height = height;

      this.Reset(cmd);
    }

    public override void Reset(string cmd)
    {
      this.currentBit = 0;
      this.bitBuffer = 0;
      this.column = 0;
      this.tmpBufferIndex = 0;

      this.Init(cmd);
    }

    protected void Add()
    {
      this.Add(this.bitBuffer);
      this.bitBuffer = 0;
      this.currentBit = 0;
    }

    protected void Add(byte b)
    {
      if (this.tmpBufferIndex <= 0)
      {
        this.Add2Temp(0x81);
        this.Compress = true;
        this.Add2Temp(b);
        return;
      }

      int count = this.GetTempCount();

      // Example: 0xAA, 0xAA gives [0x82, 0xAA]. Then 0x55 writes that group and starts [0x81,
      // 0x55]. Then 0x00 turns it literal as [0x02, 0x55, 0x00]. Another 0x00 drops that 0x00,
      // writes [0x01, 0x55] and starts the run [0x82, 0x00].
      if (b == this.GetTempLast())
      {
        if (this.Compress)
        {
          if (++count > 127)
          {
            this.WriteTemp();
            this.Add2Temp(0x81);
          }
          else
          {
            this.tmpBuffer[0]++;
            return;
          }
        }
        else
        {
          this.tmpBuffer[0]--;
          this.tmpBufferIndex--;

          this.WriteTemp();
          this.Add2Temp(0x82);
          this.Compress = true;
        }
      }
      else
      {
        // A one-byte run becomes a literal group by clearing its high bit, so the new byte joins
        // it instead of opening another group.
        if (count == 1)
        {
          this.Compress = false;
          this.tmpBuffer[0] &= 0x7f;
        }

        if (this.Compress)
        {
          this.WriteTemp();
          this.Add2Temp(0x81);
          this.Compress = true;
        }
        else
        {
          if (++count > 127)
          {
            this.WriteTemp();
            this.Add2Temp(0x81);
            this.Compress = true;
          }
          else
          {
            this.tmpBuffer[0]++;
          }
        }
      }

      this.Add2Temp(b);
    }

    private void Add2Temp(byte b)
    {
      this.tmpBuffer[this.tmpBufferIndex++] = b;
    }

    private void WriteTemp()
    {
      for (int i = 0; i < this.tmpBufferIndex; i++)
      {
        switch (this.tmpBuffer[i])
        {
          // Bytes 0x0D, 0x1B and 0x5B, headers included, get a 0x5B prefix, which GetNext drops
          // when reading.
          case 0x0D:
          case 0x1B:
          case 0x5B:
            this.AddCompressed(0x5B);
            break;
        }

        this.AddCompressed(this.tmpBuffer[i]);
      }

      this.tmpBufferIndex = 0;
    }

    private int GetTempCount()
    {
      return (this.tmpBuffer[0] & 0x7f);
    }

    private int GetTempLast()
    {
      return (this.tmpBuffer[this.tmpBufferIndex - 1]);
    }

    private byte GetNext(ref int index)
    {
      if (this.Buffer[this.HeaderSize + index++] == 0x5B)
      {
        return this.Buffer[this.HeaderSize + index++];
      }

      return this.Buffer[this.HeaderSize + index - 1];
    }

    protected override void Finish()
    {
      if (this.tmpBufferIndex > 0)
      {
        this.WriteTemp();
      }
    }

    public void AddBit(bool b)
    {
      if (b)
      {
        this.bitBuffer |= (byte)(1 << (7 - this.currentBit));
      }

      this.column++;

      // The last byte of a row is flushed even if not full, so each row starts on a byte boundary
      // and its unused low bits stay zero.
      if (++this.currentBit > 7 || this.column >= this.width)
      {
        this.Add();

        if (this.column >= this.width)
        {
          this.column = 0;
        }
      }
    }

    private int _count;

    private byte _byte;

    private bool _compressed = false;                  

    /// <summary>
    /// Index 0 resets the group state. In a run, each call returns the same byte without reading;
    /// in a literal group, each call reads a new byte.
    /// </summary>
    protected  byte GetDecompressed(ref int index)
    {
      if (index == 0)
      {
        _count = 0;
      }

      if (_count <= 0)
      {
        _byte = this.GetNext(ref index);
        _compressed = (_byte & 0x80) == 0 ? false : true;
        _count = _byte & 0x7f;
        _byte = this.GetNext(ref index);

      }
      else
      {
        if (!_compressed)
        {
          _byte = this.GetNext(ref index);
        }
      }

      if (--_count <= 0)
      {
        // Once the last group is used up, index becomes -1 to mark the end of data.
        if (index >= (this.CurrentIndex - this.HeaderSize))
        {
          index = -1;
        }
      }

      return _byte;
    }

    protected virtual bool CheckCompression()
    {
      return true;
    }
  }

  #endregion
}
