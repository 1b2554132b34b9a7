using System;
using System.IO;
using System.Text;

namespace TorvoZo.Devices
{
  /// <summary>
  /// Class to read S-record firmware files (S1, S2 and S3 records) into an internal buffer.
  /// </summary>
  internal class FirmwareHexFile
  {
    /// <summary>
    /// The start address of the firwmare data.
    /// </summary>
    private int _startAddress;

    /// <summary>
    /// The end address of the firmware data.
    /// </summary>
    private int _endAddress;

    #region Properties

    /// <summary>
    /// Gets the start addess of the firmware stored in this very object.
    /// </summary>
    public int StartAddress
    {
      get
      {
        return _startAddress;
      }
    }

    /// <summary>
    /// Gets the end addess of the firmware stored in this very object.
    /// </summary>
    public int EndAddress
    {
      get
      {
        return _endAddress;
      }
    }

    /// <summary>
    /// Gets the data buffer that stores the actual firmware data.
    /// </summary>
    public byte[] Buffer
    {
      get
      {
        return _buffer;
      }
    }

    #endregion // Properties

    /// <summary>
    /// Translates the specified string in hexadecimal representation to the respective value of type integer.
    /// </summary>
    /// <param name="s">The hexadecimal string that should be converted.</param>
    /// <param name="offset">The start position.</param>
    /// <param name="len">The number of chars to take from the string.</param>
    /// <returns>A number of type integer.</returns>
    private int Hex2Int(string s, int offset, int len)
    {
      int i = 0;
      for (int l = offset; l < offset + len; l++)
      {
        int c;
        // Each character adds four bits, so "1A" gives 26. Characters that are not hex digits
        // count as 0 instead of failing. With len 8, values from 80000000 upward overflow to a
        // negative int.
        i <<= 4;
        switch (s[l])
        {
          case '0': c = 0; break;
          case '1': c = 1; break;
          case '2': c = 2; break;
          case '3': c = 3; break;
          case '4': c = 4; break;
          case '5': c = 5; break;
          case '6': c = 6; break;
          case '7': c = 7; break;
          case '8': c = 8; break;
          case '9': c = 9; break;
          case 'A': c = 10; break;
          case 'B': c = 11; break;
          case 'C': c = 12; break;
          case 'D': c = 13; break;
          case 'E': c = 14; break;
          case 'F': c = 15; break;
          case 'a': c = 10; break;
          case 'b': c = 11; break;
          case 'c': c = 12; break;
          case 'd': c = 13; break;
          case 'e': c = 14; break;
          case 'f': c = 15; break;
          default: c = 0; break;
        }
        i += c;
      }
      return i;
    }

    /// <summary>
    /// Firmware, up to 4 megabytes.
    /// </summary>
    private byte[] _buffer = new byte[4194304];

    /// <summary>
    /// Initializes a new instance of this class based on the specified S-record file.
    /// </summary>
    /// <param name="fileName">The name of the S-record file to read.</param>
    /// <exception cref="System.IO.FileNotFoundException">The specified firmware file does not exist.</exception>
    /// <exception cref="System.ArgumentNullException">The specified file name is a null reference or an empty string.</exception>
    public FirmwareHexFile(string fileName)
    {
      string line;
      int address = 0;
      int nCount;
      int lineOffset = 0;

      if (string.IsNullOrEmpty(fileName))
      {
        throw new ArgumentNullException("fileName");
      }
      if (!System.IO.File.Exists(fileName))
      {
        throw new FileNotFoundException("firmware file not found", fileName);
      }
      // Both start at the extremes so the first data record sets them. A file without data records
      // leaves StartAddress at Int32.MaxValue and EndAddress at 0. EndAddress is exclusive: it is
      // the address after the last byte written.
      _startAddress = Int32.MaxValue;
      _endAddress = 0;
      StreamReader sr = new StreamReader(new FileStream(fileName, FileMode.Open, FileAccess.Read), Encoding.ASCII);
      while ((line = sr.ReadLine()) != null)
      {
        if (line.Length >= 2 && line[0] == 'S')
        {
          nCount = 0;
          switch (line[1])
          {
            case '1':
              if (line.Length < 8)
              { // Record too short, we jump to the next line.
                continue;
              }
              // The count byte covers address, data and checksum. S1 has 2 address bytes plus 1
              // checksum byte, so count 0x13 (19) means 16 data bytes. S2 subtracts 4 and S3
              // subtracts 5 in the same way.
              nCount = Hex2Int(line, 2, 2) - 3;
              address = Hex2Int(line, 4, 4);
              // Data starts after 'S', the type digit, 2 count characters and 4 address
              // characters.
              lineOffset = 8;
              break;
            case '2':
              if (line.Length < 10)
              { // Record too short, we jump to the next line.
                continue;
              }
              nCount = Hex2Int(line, 2, 2) - 4;
              address = Hex2Int(line, 4, 6);
              lineOffset = 10;
              break;
            case '3':
              if (line.Length < 12)
              { // Record too short, we jump to the next line.
                continue;
              }
              nCount = Hex2Int(line, 2, 2) - 5;
              address = Hex2Int(line, 4, 8);
              lineOffset = 12;
              break;
            // These record types keep nCount at 0, so nothing is stored from them.
            case '0':
            case '4':
            case '5':
            case '6':
            case '7':
            case '8':
            case '9':
              // For this sort of record, we re going to jump to the very next line...
              break;
            default:
              // More or less a (probably damaged) record, we jump to the next line.
              continue;
          }
          if (nCount > 0)
          { // Check in order to find out whether there are any data
            // Skips records whose data would run outside the 4 MB buffer, including negative S3
            // addresses, and records whose line holds fewer than 2 characters per data byte.
            if (address < 0 || address > _buffer.Length - nCount || line.Length < lineOffset + 2 * nCount)
            { // Record data outside the buffer or beyond the line, we jump to the next line.
              continue;
            }
            if (address < _startAddress)
            {
              _startAddress = address;
            }
            if (address + nCount > _endAddress)
            {
              _endAddress = address + nCount;
            }
            // Overlapping records overwrite earlier bytes. Bytes that no record writes stay 0.
            for (int i = lineOffset; i < lineOffset + 2 * nCount; i += 2)
            {
              byte b = (byte)Hex2Int(line, i, 2);
              _buffer[address++] = b;
            }
          }
        }
      }
      sr.Close();
      sr.Dispose();
    }
  }
}
