namespace TorvoZo.DataCarriers
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.Diagnostics.CodeAnalysis;
  using System.Globalization;
  using System.Text;

  using TorvoZo.CP.KeyDecode;
  using TorvoZo.Common.Identifications;

  /// <summary>
  /// Not documented yet.
  /// </summary>
  public static class DataCarrierHelper
  {
    /// <summary>
    /// Creates the free space date bytes.
    /// </summary>
    /// <param name="date">The date.</param>
    /// <returns></returns>
    public static byte[] CreateFreeSpaceDateBytes(DateTime date)
    {
      // date must not undercut 01.01.1996
      if (date < new DateTime(1996, 1, 1))
      {
        throw new ArgumentException("specified date must not undercut 01.01.2166", "date");
      }

      // date must not exceed 31.08.2166
      if (date > new DateTime(2166, 8, 31))
      {
        throw new ArgumentException("specified date must not exceed 31.08.2166", "date");
      }

      // Jahr: Bits 5-15 - (Jahr-1996)*12>>5  +  Monat: Bits 5-15 (MonatWert-1)>>5+Tag: Bits 0-4
      UInt16 dateValue = (UInt16) ((((date.Month - 1) + ((date.Year - 1996) * 12)) << 5) + date.Day);
      // Packs months since January 1996 above a five-bit day. 31.08.2166 gives ((170 * 12 + 7) <<
      // 5) + 31 = 65535, the largest UInt16. Example: 16.04.2017 gives (255 << 5) + 16 = 8176 =
      // 0x1FF0. GetBytes uses machine byte order, and CreateFreeSpaceDate reads with the same
      // order.
      byte[] bytesDateValue = BitConverter.GetBytes(dateValue);
      return bytesDateValue;
    }

    /// <summary>
    /// Creates the free space date.
    /// </summary>
    /// <param name="dateBytes">The date bytes.</param>
    /// <returns></returns>
    public static DateTime CreateFreeSpaceDate(byte[] dateBytes)
    {
      if (dateBytes == null)
      {
        throw new ArgumentNullException("dateBytes");
      }

      if (dateBytes.Length < 2)
      {
        throw new ArgumentException("dateBytes");
      }
      
      UInt16 dateValue = BitConverter.ToUInt16(dateBytes, 0);

      // Day 0 is read as the first of the month. A day beyond the month length makes the DateTime
      // constructor throw ArgumentOutOfRangeException.
      int day = dateValue & 31;
      if (day == 0)
      {
        day = 1;
      }

      // The upper eleven bits are months since January 1996. 2047 decodes to 1996 + 170 years and
      // month 1 + 7, i.e. August 2166.
      int value2 = dateValue >> 5;
      int year = 1996 + (value2 / 12);
      int month = 1 + (value2 % 12);

      return new DateTime(year, month, day);
    }

    /// <summary>
    /// Arrays the contains value.
    /// </summary>
    /// <param name="array">The array.</param>
    /// <param name="valueRequested">The value requested.</param>
    /// <returns></returns>
    public static bool ArrayContainsValue(DataCarrierReadWritePosition[] array, DataCarrierReadWritePosition valueRequested)
    {
      bool isMatch = false;

      // A null array throws NullReferenceException at the foreach.
      foreach (DataCarrierReadWritePosition readWritePosition in array)
      {
        if (readWritePosition == valueRequested)
        {
          // stop searching when found the value
          isMatch = true;
          break;
        }
      }

      return isMatch;
    }

    /// <summary>
    /// Extracts the manufacturer name from card flags.
    /// </summary>
    /// <param name="dataCarrier">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static string ExtractManufacturerNameFromCardFlags(DataCarrier dataCarrier)
    {
      string result = null;
      // Returns null both when no card flags exist and when the manufacturer is Undefined. The
      // text is the ToString of the value; ExtractManufacturerCodeFromCardFlags gives the numeric
      // code.
      if (dataCarrier.CardFlags != null && dataCarrier.CardFlags.ManufacturerInfo != CardFlags.Manufacturer.Undefined)
      {
        result = dataCarrier.CardFlags.ManufacturerInfo.ToString();
      }

      return result;
    }

    /// <summary>
    /// Extracts the manufacturer code from card flags.
    /// </summary>
    /// <param name="dataCarrier">The data carrier.</param>
    /// <returns></returns>
    public static int? ExtractManufacturerCodeFromCardFlags(DataCarrier dataCarrier)
    {
      int? result = null;
      if (dataCarrier.CardFlags != null && dataCarrier.CardFlags.ManufacturerInfo != CardFlags.Manufacturer.Undefined)
      {
        result = (int)dataCarrier.CardFlags.ManufacturerInfo;
      }

      return result;
    }

    /// <summary>
    /// Tests the bit.
    /// </summary>
    /// <param name="value">Value</param>
    /// <param name="bitNumber">Bit Number</param>
    /// <returns>true if bit is set, false if bit is not set</returns>
    public static bool TestBit(byte value, int bitNumber)
    {
      if (bitNumber > 7)
      {
        throw new ArgumentOutOfRangeException("bitNumber", "bit number exceeds the range of the value");
      }
      // Bit 0 is the least significant bit; valid bit numbers are 0..7.
      return (value & (1 << bitNumber)) != 0;
    }

    /// <summary>
    /// Sets the bit.
    /// </summary>
    /// <param name="value">Value</param>
    /// <param name="bitNumber">Bit number</param>
    [SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference", MessageId = "0#")]
    public static void SetBit(ref byte value, int bitNumber)
    {
      if (bitNumber > 7)
      {
        throw new ArgumentException("Position out of range", "bitNumber");
      }

      // only invert the bit if desired value
      bool isBitSet = TestBit(value, bitNumber);
      if (!isBitSet)
      {
        // The XOR runs only when the bit is clear, so this only ever sets the bit and never clears
        // it. Calling it twice leaves the bit set.
        value = (byte) (value ^ (1 << bitNumber));
      }
    }

    /// <summary>
    /// Returns the width of an I2of5 barcode
    /// including quiet zones in mm
    /// using specified ratio and thin line dimension
    /// </summary>
    /// <param name="digitCount">Digit count</param>
    /// <param name="thinLineDim">Dimension of the thin line <unit>mm</unit></param>
    /// <param name="ratio">the ratio (1:2 | 1:3)</param>
    /// <returns>the calculated width <unit>mm</unit></returns>
    public static float CalculateI2Of5BarcodeWidth(int digitCount, float thinLineDim, float ratio)
    {
      // Each digit takes 2 wide and 3 narrow elements, i.e. 2 * ratio + 3 thin-line units, and
      // start and stop add 6 + ratio units. Example: 10 digits, ratio 3, 0.33 mm gives (90 + 6 +
      // 3) * 0.33 = 32.67 mm.
      return (float) (((digitCount * ((2 * ratio) + 3)) + 6 + ratio) * thinLineDim);
    }

    /// <summary>
    /// Creates the card flags.
    /// </summary>
    /// <param name="chipFlagsVersion">Not documented yet.</param>
    /// <param name="chipFlagsBytes">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static CardFlags CreateCardFlags(int chipFlagsVersion, byte[] chipFlagsBytes)
    {
      return CardFlags.Create(chipFlagsVersion, chipFlagsBytes);
    }

    /// <summary>
    /// Gets the invalidated flag from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// The invalidated flag from layer data.
    /// </returns>
    public static bool InvalidatedFlagFromLayerData(int applNr, BitArray data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      // Rounds up to whole bytes, e.g. 12 bits need 2 bytes. CopyTo packs bit 0 of the BitArray
      // into the least significant bit of byte 0. An empty BitArray gives an empty array, which
      // the byte overload rejects as too short.
      int noOfBytes = (int) Math.Ceiling((double)(data.Length / 8.0));
      byte[] dataBytes = new byte[noOfBytes];
      data.CopyTo(dataBytes, 0);

      return InvalidatedFlagFromLayerData(applNr, dataBytes);
    }

    /// <summary>
    /// Gets the invalidated flag from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// The invalidated flag from layer data.
    /// </returns>
    public static bool InvalidatedFlagFromLayerData(int applNr, byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      bool result = false;
      if (applNr.Equals(32))
      {
        // OCC
        // 0110 0010 0000 0100
        if (data.Length < 4)
        {
          throw new ArgumentException("minimum data size must be four bytes", "data");
        }
        // Application 32 keeps its date in bytes 2-3, so the invalidated flag is bit 2 of byte 3.
        // This matches the bit set in FillFixDataWithExpirationDateOCC.
        result = ((data[3] & 0x04) != 0);
      }
      else
      {
        // Standard
        // 0110 0010 0000 0100
        if (data.Length < 2)
        {
          throw new ArgumentException("minimum data size must be two bytes", "data");
        }
        // Other applications keep the date in bytes 0-1, and the flag is bit 2 of byte 1, as set
        // by FillFixDataWithExpirationDateStandard.
        result = ((data[1] & 0x04) != 0);
      }
      return result;
    }

    /// <summary>
    /// Depots the ticket flag from layer data.
    /// </summary>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flag")]
    static bool DepotTicketFlagFromLayerDataImpl(byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      if (data.Length < 2)
      {
        throw new ArgumentException("minimum data size must be two bytes", "data");
      }

      bool result = false;

      // zeitliches Ablaufdatum 0.Tag / 0.Monat / 0.Jahr
      int flags = (data[1] >> 3);
      // True when the day field (bits 3-7 of byte 1) is zero. The flag bits 0-2 do not affect the
      // result.
      result = flags == 0;

      return result;
    }

    /// <summary>
    /// Depots the ticket flag from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flag")]
    public static bool DepotTicketFlagFromLayerData(int applNr, BitArray data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      int noOfBytes = (int) Math.Ceiling((double) (data.Length/8.0));
      byte[] dataBytes = new byte[noOfBytes];
      data.CopyTo(dataBytes, 0);

      return DepotTicketFlagFromLayerDataImpl(dataBytes);
    }

    /// <summary>
    /// Depots the ticket flag from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flag")]
    public static bool DepotTicketFlagFromLayerData(int applNr, byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      bool result = false;
      if (applNr.Equals(32))
      {
        // OCC
        // 0001 1000 0001 1000
        if (data.Length < 4)
        {
          throw new ArgumentException("minimum data size must be four bytes", "data");
        }
        byte[] tmpData = new byte[2];
        // Moves the application 32 date bytes into positions 0-1, where the shared decoder expects
        // them.
        tmpData[0] = data[2];
        tmpData[1] = data[3];
        result = DepotTicketFlagFromLayerDataImpl(tmpData);
      }
      else
      {
        // Standard
        // 0001 1000 0001 1000
        if (data.Length < 2)
        {
          throw new ArgumentException("minimum data size must be two bytes", "data");
        }
        result = DepotTicketFlagFromLayerDataImpl(data);
      }
      return result;
    }

    /// <summary>
    /// Expiries the date from layer data.
    /// </summary>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    static DateTime ExpiryDateFromLayerDataImpl(byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      if (data.Length < 2)
      {
        throw new ArgumentException("minimum data size must be two bytes", "data");
      }

      // zeitliches Ablaufdatum 0.Tag / 0.Monat / 0.Monat_Jahr
      // Standard-Datum: 
      // bis 255 - Bit 15 ord 1 waere auch moeglich
      
      //nachkomma stelle zu int (bis 255) 1996 plus Monat_Jahr: 1996 + 255/12 = 1996+21 = 2017
      //0001 0100 0010 1000 | 1010 0011 0000 1110 |0110 0010 0000 0100
      //------------------- | ------------------- | -----------------
      //Ablaufdatum:         Barcode zeitlich      Sonderregelungen
      //16.04.2017           ab 16.04.2052

      int year = data[0];
      // A raw byte of 128..255 is used as is and 0..127 gets 256 added, so the month count spans
      // 128..383, i.e. September 2006 to December 2027. This undoes the byte truncation in
      // FillFixDataWithExpirationDateStandard/OCC, so dates in that window round-trip. Example:
      // 0xFF gives 255, i.e. 1996 + 21 years and month 1 + 3, April 2017; 0x00 gives 256, i.e. May
      // 2017; 0x7F gives 383, i.e. December 2027.
      if (data[0] < 128)
      {
        year = data[0] + 255 + 1;
      }

      int calcYear = 1996 + (year / 12);
      int calcMonth = 1 + (year % 12);

      // Bits 3-7 of the second byte hold the day; bits 0-2 hold flags and are dropped by the
      // shift.
      int day = (byte)(data[1] >> 3);
      // Day 0 is the same condition DepotTicketFlagFromLayerDataImpl reports as a depot ticket. It
      // resolves to the last day of the month. Example: month count 255 with day 0 gives
      // 30.04.2017.
      if (day == 0)
      {
        // no end date available
        day = DateTime.DaysInMonth(calcYear, calcMonth);
      }

      // A day larger than the month allows (e.g. 31 in April) makes the DateTime constructor throw
      // ArgumentOutOfRangeException. CheckDataForValidExpirationDate depends on that throw.
      return new DateTime(calcYear, calcMonth, day);
    }

    /// <summary>
    /// Expiries the date from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static DateTime ExpiryDateFromLayerData(int applNr, BitArray data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      int noOfBytes = (int) Math.Ceiling((double)(data.Length / 8.0));
      byte[] dataBytes = new byte[noOfBytes];
      data.CopyTo(dataBytes, 0);

      return ExpiryDateFromLayerData(applNr, dataBytes);
    }

    /// <summary>
    /// Expiries the date from layer data.
    /// </summary>
    /// <param name="applNr">Not documented yet.</param>
    /// <param name="data">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static DateTime ExpiryDateFromLayerData(int applNr, byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      DateTime result = new DateTime();
      if (applNr.Equals(32))
      {
        // OCC
        // 0110 0010 0000 0100
        if (data.Length < 4)
        {
          throw new ArgumentException("minimum data size must be four bytes", "data");
        }
        byte[] tmpData = new byte[2];
        // Moves the application 32 date bytes into positions 0-1, where the shared decoder expects
        // them.
        tmpData[0] = data[2];
        tmpData[1] = data[3];
        result = ExpiryDateFromLayerDataImpl(tmpData);
      }
      else
      {
        // Standard
        // 0110 0010 0000 0100
        if (data.Length < 2)
        {
          throw new ArgumentException("minimum data size must be two bytes", "data");
        }
        result = ExpiryDateFromLayerDataImpl(data);
      }
      return result;
    }
    
    /// <summary>
    /// Creates the fix data prefix.
    /// </summary>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static byte[] CreateFixDataPrefix(DateTime expiryDate)
    {
      return CreateFixDataPrefix(expiryDate, false);
    }

    /// <summary>
    /// Creates the fix data prefix.
    /// </summary>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <param name="invalidated">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static byte[] CreateFixDataPrefix(DateTime expiryDate, bool invalidated)
    {
      byte[] result = new byte[2];
      FillFixDataWithExpirationDateStandard(ref result, expiryDate, invalidated);
      return result;
    }

    /// <summary>
    /// Creates the fix data prefixOCC.
    /// </summary>
    /// <param name="expiryDate">The expiry date.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static byte[] CreateFixDataPrefixOCC(DateTime expiryDate)
    {
      return CreateFixDataPrefixOCC(expiryDate, false);
    }

    /// <summary>
    /// Creates the fix data prefix OCC.
    /// </summary>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <param name="invalidated">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static byte[] CreateFixDataPrefixOCC(DateTime expiryDate, bool invalidated)
    {
      // Bytes 0-1 stay zero; the date and flag go into bytes 2-3.
      byte[] result = new byte[4];
      FillFixDataWithExpirationDateOCC(ref result, expiryDate, invalidated);
      return result;
    }

    /// <summary>
    /// Fills the fix data with expiration date.
    /// </summary>
    /// <param name="fixData">Not documented yet.</param>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <param name="invalidated">Not documented yet.</param>
    [SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference", MessageId = "0#")]
    public static void FillFixDataWithExpirationDate(ref byte[] fixData, DateTime expiryDate, bool invalidated)
    {
      FillFixDataWithExpirationDateStandard(ref fixData, expiryDate, invalidated);
    }

    /// <summary>
    /// Fills the fix data with expiration date.
    /// </summary>
    /// <param name="fixData">Not documented yet.</param>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <param name="invalidated">Not documented yet.</param>
    [SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference", MessageId = "0#")]
    public static void FillFixDataWithExpirationDateStandard(ref byte[] fixData, DateTime expiryDate, bool invalidated)
    {
      if (fixData.Length < 2)
      {
        throw new ArgumentException("wrong data length", "fixData");
      }

      // The year check makes the conditional below always take Year - 1996.
      if (expiryDate.Year < 1996)
      {
        throw new ArgumentException("year of date must be greater or equal to 1996", "expiryDate");
      }

      // [0-1989]
      // 0001 0100 0010 1000
      // Ablaufdatum:            16.04.2017
      // -------------------
      // nachkomma stelle zu ins (bis 255)
      // 1996 plus Monat_Jahr:   1996 + 255/12 = 1996 + 21 = 2017 
      
      int expDtYear = (expiryDate.Year < 1996) ? 0 : (expiryDate.Year - 1996); // max: 255
      int expDtMonth = expiryDate.Month - 1; // max: 11
      int expDtDay = expiryDate.Day; // max: 31

      // The cast keeps only the low eight bits of the month count since January 1996. Example:
      // 16.04.2017 gives 21 * 12 + 3 = 255 = 0xFF; 01.01.2020 gives 288, stored as 32, which the
      // reader maps back to 288. Dates outside September 2006 to December 2027 do not read back as
      // written.
      fixData[0] = (byte) ((expDtYear * 12) + expDtMonth);
      // The day goes in bits 3-7 (1..31 becomes 8..248), so bits 0-2 stay clear for flags; bit 2
      // is the invalidated flag. Example: day 16 gives 0x80, or 0x84 when invalidated.
      fixData[1] = (byte) (expDtDay << 3);
      
      // set invalidated flag
      if (invalidated)
      {
        SetBit(ref fixData[1], 2);
      }
    }

    /// <summary>
    /// Fills the fix data with expiration date.
    /// </summary>
    /// <param name="fixData">Not documented yet.</param>
    /// <param name="expiryDate">Not documented yet.</param>
    /// <param name="invalidated">Not documented yet.</param>
    [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "invalidated")]
    [SuppressMessage("Microsoft.Design", "CA1045:DoNotPassTypesByReference", MessageId = "0#")]
    public static void FillFixDataWithExpirationDateOCC(ref byte[] fixData, DateTime expiryDate, bool invalidated)
    {
      if (fixData.Length < 4)
      {
        throw new ArgumentException("wrong data length", "fixData");
      }

      if (expiryDate.Year < 1996)
      {
        throw new ArgumentException("year of date must be greater or equal to 1996", "expiryDate");
      }

      // (1500+)
      // 0110 0010 0000 1000
      // Ablaufdatum:            16.04.2017
      // -------------------
      // nachkomma stelle zu ins (bis 255)
      // 1996 plus Monat_Jahr:   1996 + 255/12 = 1996 + 21 = 2017 
      
      int expDtYear = (expiryDate.Year < 1996) ? 0 : (expiryDate.Year - 1996); // max: 255
      int expDtMonth = expiryDate.Month - 1; // max: 11
      int expDtDay = expiryDate.Day; // max: 31

      // Only bytes 2-3 are written; bytes 0-1 of the caller's array are left unchanged.
      fixData[2] = (byte) ((expDtYear * 12) + expDtMonth);
      fixData[3] = (byte) (expDtDay << 3);

      // set invalidated flag
      if (invalidated)
      {
        SetBit(ref fixData[3], 2);
      }
    }

    /// <summary>
    /// Checks the data for valid expiration date.
    /// </summary>
    /// <param name="data">Not documented yet.</param>
    /// <param name="exception">Not documented yet.</param>
    public static void CheckDataForValidExpirationDate(byte[] data, Exception exception)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data", "data must not be a null reference");
      }

      // bits:
      // xxxx 0000 0.Tag: Bits i.O.  => Ablaufdatum
      // 0110 0010 0000 0100

      if (data.Length < 2)
      {
        throw new ArgumentException("minimum data size must be two bytes", "data");
      }

      try
      {
        // Only the two-byte standard layout at bytes 0-1 is checked. Nothing is returned; success
        // means no exception.
        ExpiryDateFromLayerDataImpl(data);
      }
      catch
      {
        // A supplied exception replaces the original one. Otherwise "throw;" rethrows the original
        // exception with its stack trace kept.
        if (exception != null)
        {
          throw exception;
        }
        else
        {
          throw;
        }
      }
    }

    /// <summary>
    /// Not documented yet.
    /// </summary>
    /// <param name="data">Not documented yet.</param>
    /// <returns>Not documented yet.</returns>
    public static string ByteArrayToDisplayString(byte[] data)
    {
      StringBuilder builder = new StringBuilder();

      // Example: { 0x0A, 0xFF } gives "{ 0x0A 0xFF }", and an empty array gives "{ }". A null
      // array throws NullReferenceException in the loop.
      builder.Append("{ ");
      foreach (byte bt in data)
      {
        builder.Append("0x");
        builder.Append(bt.ToString("X2", CultureInfo.InvariantCulture));
        builder.Append(" ");
      }
      builder.Append("}");

      return builder.ToString();
    }

    /// <summary>
    /// Not documented yet.
    /// </summary>
    /// <param name="data">Not documented yet.</param>
    /// <param name="start">Not documented yet.</param>
    /// <param name="length">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static string ByteArrayToDisplayString(byte[] data, int start, int length)
    {
      byte [] startData = new byte[length];
      // Array.Copy throws when start + length runs past the end of data; a length of 0 gives "{
      // }".
      Array.Copy(data, start, startData, 0, length);
      return ByteArrayToDisplayString(startData);
    }
    
    /// <summary>
    /// Not documented yet.
    /// </summary>
    /// <param name="dataBits">Not documented yet.</param>
    /// <returns>Not documented yet.</returns>
    public static string BitArrayToDisplayString(BitArray dataBits)
    {
      if (dataBits == null)
      {
        throw new ArgumentNullException("dataBits");
      }

      StringBuilder builder = new StringBuilder();

      // convert to byte array
      int noOfBytes = (int)Math.Ceiling((double)(dataBits.Length / 8.0));
      byte[] dataBytes = new byte[noOfBytes];
      dataBits.CopyTo(dataBytes, 0);

      // Example: bits of 0x0A, 0xFF give "{0x0A 0xFF }".
      builder.Append("{");
      foreach (byte bt in dataBytes)
      {
        builder.Append("0x");
        builder.Append(bt.ToString("X2", CultureInfo.InvariantCulture));
        builder.Append(" ");
      }
      builder.Append("}");

      return builder.ToString();
    }

    /// <summary>
    /// Not documented yet
    /// </summary>
    /// <param name="bitArray">Not documented yet.</param>
    /// <returns>Not documented yet.</returns>
    public static byte[] BitArrayToByteArray(BitArray bitArray)
    {
      // convert to byte array
      int noOfBytes = (int)Math.Ceiling((double)(bitArray.Length / 8.0));
      byte[] result = new byte[noOfBytes];
      bitArray.CopyTo(result, 0);

      return result;
    }

    /// <summary>
    /// Data the carriers are not equal.
    /// </summary>
    /// <param name="dc1">Not documented yet.</param>
    /// <param name="dc2">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static bool DataCarriersAreNotEqual(DataCarrier dc1, DataCarrier dc2)
    {
      return !DataCarriersAreEqual(dc1, dc2);
    }

    /// <summary>
    /// Data the carriers are equal.
    /// </summary>
    /// <param name="dc1">Not documented yet.</param>
    /// <param name="dc2">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    [SuppressMessage("Microsoft.Performance", "CA1808:AvoidCallsThatBoxValueTypes")]
    public static bool DataCarriersAreEqual(DataCarrier dc1, DataCarrier dc2)
    {
      bool result = false;
      
      // dc-identification
      // readposition
      // layers
      if ((dc1.Identification == dc2.Identification) && (dc1.ReadPosition == dc2.ReadPosition))
      {
        List<Layer> layers1 = dc1.RetrieveLayers(typeof(Layer), LayerAction.Read);
        List<Layer> layers2 = dc2.RetrieveLayers(typeof(Layer), LayerAction.Read);
        if (layers1.Count == layers2.Count)
        {
          bool layersAreEqual = false;
          IList<RFLayer> l1 = dc1.RetrieveLayers<RFLayer>(LayerAction.Read);
          IList<RFLayer> l2 = dc2.RetrieveLayers<RFLayer>(LayerAction.Read);
          layersAreEqual = LayerCollectionsAreEqual(l1, l2);
          bool barcodeLayersAreEqual = true;
          bool magnetLayersAreEqual = true;
          result = layersAreEqual && barcodeLayersAreEqual && magnetLayersAreEqual;
        }
      }

      // return result
      return result;
    }

    /// <summary>
    /// Layers the collections are equal.
    /// </summary>
    /// <param name="rfLayers1">Not documented yet.</param>
    /// <param name="rfLayers2">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    static bool LayerCollectionsAreEqual(IList<RFLayer> rfLayers1, IList<RFLayer> rfLayers2)
    {
      // number of layers must exactly the same
      if (rfLayers1.Count != rfLayers2.Count)
      {
        return false;
      }

      // search for every layer of collection 1 in collection 2
      foreach (RFLayer rfLayer1 in rfLayers1)
      {
        // search for layer in every layer of collection 2
        RFLayer rfLayer2 = FindLayerByLayerNumber(rfLayers2, rfLayer1.LayerNumber);
        if (rfLayer2 == null)
        {
          return false;
        }
        if (rfLayer2 != null)
        {
          // check for required information's
          bool result = LayersAreEqual(rfLayer1, rfLayer2);

          // compare return result
          if (result == false)
          {
            return false;
          }
        }
      }

      // search for every layer of collection 2 in collection 1
      foreach (RFLayer rfLayer2 in rfLayers2)
      {
        // search for layer in every layer of collection 1
        RFLayer rfLayer1 = FindLayerByLayerNumber(rfLayers1, rfLayer2.LayerNumber);
        if (rfLayer1 == null)
        {
          return false;
        }
        if (rfLayer1 != null)
        {
          // check for required information's
          bool result = LayersAreEqual(rfLayer2, rfLayer1);

          // compare return result
          if (result == false)
          {
            return false;
          }
        }
      }

      // everything matches
      return true;
    }

    /// <summary>
    /// Layers the are equal.
    /// </summary>
    /// <param name="layer1">Not documented yet.</param>
    /// <param name="layer2">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    static bool LayersAreEqual(RFLayer layer1, RFLayer layer2)
    {
      bool result = false;

      // required fields
      //   layer number
      //   layer action
      //   application nr
      //   company nr
      //   expiration date
      //   invalidated flag
      //   layer data
      if ((layer1.LayerNumber == layer2.LayerNumber) &&
        (layer1.LayerAction == layer2.LayerAction) &&
        (layer1.ApplicationNumber == layer2.ApplicationNumber) &&
        (layer1.CompanyNumber == layer2.CompanyNumber) &&
        (layer1.ExpiryDate == layer2.ExpiryDate) &&
        (layer1.Invalidated == layer2.Invalidated) &&
        LayerDataAreEqual(layer1.GetData(), layer2.GetData()) &&
        LayerDataAreEqual(layer1.GetVariableData(), layer2.GetVariableData()))
      {
        // match
        result = true;
      }

      // return result
      return result;
    }

    /// <summary>
    /// Layers the data are equal.
    /// </summary>
    /// <param name="data1">Not documented yet.</param>
    /// <param name="data2">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    static bool LayerDataAreEqual(byte[] data1, byte[] data2)
    {
      // size must be the same
      if (data1.Length != data2.Length)
      {
        return false;
      }

      // data must be the same
      for (int i = 0; i < data1.Length; i++)
      {
        if (data1[i] != data2[i])
        {
          return false;
        }
      }

      return true;
    }
    
    /// <summary>
    /// Not documented yet.
    /// </summary>
    public static BarcodeLayer FindMainBarcodeLayerToWrite(DataCarrier dc)
    {
      BarcodeLayer result = null;

      foreach (Layer layer in dc.Layers)
      {
        BarcodeLayer barcodeLayer = layer as BarcodeLayer;
        if (barcodeLayer != null)
        {
          if ((barcodeLayer.LayerAction == LayerAction.Create) || (barcodeLayer.LayerAction == LayerAction.Update))
          {
            if (result == null)
            {
              result = barcodeLayer;
            }
            else
            {
              // the bigger the barcode data the better the barcode is readable

              if (barcodeLayer.Data.Length > result.Data.Length)
              {
                result = barcodeLayer;
              }
            }
          }
        }
      }

      return result;
    }

    /// <summary>
    /// Not documented yet.
    /// </summary>
    /// <param name="dc">Not documented yet.</param>
    /// <returns>Not documented yet.</returns>
    public static BarcodeLayer FindFirstBarcodeLayerToWrite(DataCarrier dc)
    {
      BarcodeLayer result = null;

      foreach (Layer layer in dc.Layers)
      {
        BarcodeLayer barcodeLayer = layer as BarcodeLayer;
        if (barcodeLayer != null)
        {
          if ((barcodeLayer.LayerAction == LayerAction.Create) || (barcodeLayer.LayerAction == LayerAction.Update))
          {
            // The first match in dc.Layers order wins, even if later layers qualify.
            result = barcodeLayer;
            break;
          }
        }
      }

      return result;
    }

    /// <summary>
    /// Not documented yet.
    /// </summary>
    /// <param name="dc">Not documented yet.</param>
    /// <returns>Not documented yet.</returns>
    public static MagnetLayer FindFirstMagnetLayerToWrite(DataCarrier dc)
    {
      MagnetLayer result = null;

      foreach (Layer layer in dc.Layers)
      {
        MagnetLayer magnetLayer = layer as MagnetLayer;
        if (magnetLayer != null)
        {
          if ((magnetLayer.LayerAction == LayerAction.Create) || (magnetLayer.LayerAction == LayerAction.Update))
          {
            result = magnetLayer;
            break;
          }
        }
      }

      return result;
    }

    /// <summary>
    /// Finds the RF layer.
    /// </summary>
    /// <param name="dc">Not documented yet.</param>
    /// <param name="applicationNumber">Not documented yet.</param>
    /// <param name="companyNumber">Not documented yet.</param>
    /// <param name="layerAction">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static RFLayer FindRFLayer(DataCarrier dc, int applicationNumber, int companyNumber, LayerAction layerAction)
    {
      RFLayer result = null;

      IList<RFLayer> layers = dc.RetrieveLayers<RFLayer>(layerAction);
      foreach (RFLayer rfLayer in layers)
      {
        // Only layers returned for the given action are searched; the first match wins and null
        // means none.
        if ((rfLayer.ApplicationNumber == applicationNumber) && (rfLayer.CompanyNumber == companyNumber))
        {
          // found
          result = rfLayer;
          break;
        }
      }

      return result;
    }

    /// <summary>
    /// Finds the RF layer.
    /// </summary>
    /// <param name="dc">Not documented yet.</param>
    /// <param name="layerNumber">Not documented yet.</param>
    /// <param name="layerAction">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static RFLayer FindRFLayer(DataCarrier dc, int layerNumber, LayerAction layerAction)
    {
      RFLayer result = null;

      IList<RFLayer> layers = dc.RetrieveLayers<RFLayer>(layerAction);
      foreach (RFLayer rfLayer in layers)
      {
        if (rfLayer.LayerNumber == layerNumber)
        {
          // found
          result = rfLayer;
          break;
        }
      }

      return result;
    }

    /// <summary>
    /// Finds the layer by layer number.
    /// </summary>
    /// <param name="layers">Not documented yet.</param>
    /// <param name="layerNumber">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    static RFLayer FindLayerByLayerNumber(IList<RFLayer> layers, int layerNumber)
    {
      RFLayer result = null;

      foreach (RFLayer rfLayer in layers)
      {
        if (rfLayer.LayerNumber == layerNumber)
        {
          // found
          result = rfLayer;
          break;
        }
      }

      return result;
    }

    /// <summary>
    /// Finds the layers.
    /// </summary>
    /// <param name="layers">Not documented yet.</param>
    /// <param name="layerNumber">Not documented yet.</param>
    /// <returns>
    /// Not documented yet.
    /// </returns>
    public static List<RFLayer> FindLayers(IList<RFLayer> layers, int layerNumber)
    {
      List<RFLayer> result = new List<RFLayer>();

      foreach (RFLayer rfLayer in layers)
      {
        // Keeps input order and returns an empty list, not null, when nothing matches.
        if (rfLayer.LayerNumber == layerNumber)
        {
          // found
          result.Add(rfLayer);
        }
      }

      return result;
    }

    /// <summary>
    /// Finds the layers.
    /// </summary>
    /// <param name="layers">The layers.</param>
    /// <param name="applNr">The appl nr.</param>
    /// <param name="compNr">The comp nr.</param>
    /// <returns>List of corresponding layers</returns>
    public static List<RFLayer> FindLayers(IList<RFLayer> layers, int applNr, int compNr)
    {
      List<RFLayer> result = new List<RFLayer>();

      foreach (RFLayer rfLayer in layers)
      {
        if ((rfLayer.ApplicationNumber == applNr) && (rfLayer.CompanyNumber == compNr))
        {
          // found
          result.Add(rfLayer);
        }
      }

      return result;
    }    

    // "XXXXXXXX-XXXXXXXXXXXXXXXXXX-XXXXXXXXXX"
    /// <summary>
    /// Tries the parse data carrier number.
    /// </summary>
    /// <param name="dataCarrierNumber">The data carrier number.</param>
    /// <param name="chipId">The chip id.</param>
    /// <param name="serialNumber">The serial number.</param>
    /// <param name="luhnNumber">The luhn number.</param>
    /// <returns>
    /// 	<c>true</c> if [is data carrier number] [the specified value]; otherwise, <c>false</c>.
    /// </returns>
    /// <remarks>
    /// chip id in DEC
    /// serial number in DEC
    /// luhn number in DEC
    /// </remarks>
    [Obsolete("do not use any more, use 'DataCarrierDescriptor.FromString(string data)' instead!")]
    [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "1#")]
    [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "3#")]
    [SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "2#")]
    public static bool TryParseDataCarrierNumber(string dataCarrierNumber, out uint chipId, out ulong serialNumber, out uint luhnNumber)
    {
      // The out parameters must be assigned before any early return.
      chipId = 0;
      serialNumber = 0;
      luhnNumber = 0;

      string[] tokens = dataCarrierNumber.Split('-');
      // Accepts only "chip-serial" or "chip-serial-luhn"; an extra or missing hyphen fails. UInt32
      // holds at most 10 digits (4294967295), UInt64 at most 20.
      if ((tokens.Length < 2) || (tokens.Length > 3))
      {
        return false;
      }

      // nike id als uint (10 Stellen max)
      bool isChipId = UInt32.TryParse(tokens[0], out chipId);
      if (!isChipId)
      {
        return false;
      }

      // karten nr als ulong (18 Stellen)
      bool isSerialNumber = UInt64.TryParse(tokens[1], out serialNumber);
      if (!isSerialNumber)
      {
        return false;
      }

      // luhn nr als uint
      if (tokens.Length == 3)
      {
        bool isLuhnNumber = UInt32.TryParse(tokens[2], out luhnNumber);
        if (!isLuhnNumber)
        {
          return false;
        }
      }
      else
      {
        // calculate
        luhnNumber = IdentificationHelper.CalculateLuhnNumber(chipId, serialNumber);
      }

      // this is the expected format
      return true;
    }

  }
}
