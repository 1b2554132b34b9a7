using System;
using System.Globalization;

namespace TorvoZo.Common.Identifications
{
	/// <summary>
	/// Factory methods for ticket identifications and the check digit of data carrier numbers.
	/// </summary>
	public static class IdentificationHelper
	{
		public static RfidTicketIdentification CreateEmptyRFIDTicketIdentification()
		{
			return new RfidTicketIdentification();
		}

		public static BarcodeTicketIdentification CreateEmptyBarcodeTicketIdentification()
		{
			return new BarcodeTicketIdentification();
		}

		public static MagnetTicketIdentification CreateEmptyMagnetTicketIdentification()
		{
			return new MagnetTicketIdentification();
		}

		public static BarcodeTicketIdentification CreateBarcodeTicketIdentification(string identification, BarcodeSymbology symbology)
		{
			return new BarcodeTicketIdentification(identification, symbology);
		}

		public static MagnetTicketIdentification CreateMagnetTicketIdentification(string identification, MagnetRecordingType recordingType)
		{
			return new MagnetTicketIdentification(identification, recordingType);
		}

		public static DataCarrierDescriptor CreateDataCarrierDescriptor(uint chipId, ulong serialNumber, uint luhnNumber)
		{
			return new DataCarrierDescriptor(chipId, serialNumber, luhnNumber);
		}

		/// <summary>
		/// An RFID identification by serial number alone when the chip id is to be ignored,
		/// otherwise a data carrier descriptor with chip id, serial number and check digit.
		/// </summary>
		public static Identification CreateTicketIdentification(uint chipId, ulong serialNumber, bool ignoreChipId)
		{
			if (ignoreChipId)
				return new RfidTicketIdentification(serialNumber);
			return new DataCarrierDescriptor(chipId, serialNumber, CalculateLuhnNumber(chipId, serialNumber));
		}

		/// <summary>
		/// Luhn check digit over the decimal digits of chip id and serial number, each without
		/// leading zeros, joined. Digits are taken from the right; odd positions are doubled.
		/// </summary>
		public static uint CalculateLuhnNumber(uint chipId, ulong serialNumber)
		{
			string str = chipId.ToString(CultureInfo.InvariantCulture).TrimStart('0') + serialNumber.ToString(CultureInfo.InvariantCulture).TrimStart('0');
			int sum = 0;
			for (int i = 1; i <= str.Length; i++)
			{
				int digit = str[str.Length - i] - '0';
				if (i % 2 == 1)
				{
					digit *= 2;
					sum += digit / 10 + digit % 10;
				}
				else
					sum += digit;
			}
			sum %= 10;
			return (uint)(sum == 0 ? 0 : 10 - sum);
		}
	}
}
