using System;

namespace TorvoZo.Common.Identifications
{
	/// <summary>
	/// Search criteria created by an <see cref="Identification"/> to find the objects it identifies.
	/// </summary>
	[Serializable]
	public abstract class IdentificationSearchCriteria
	{
		private string _identificator;

		/// <summary>
		/// The identifying value (ticket number, serial number, hash ...).
		/// </summary>
		public string Identificator
		{
			get { return _identificator; }
			set { _identificator = value; }
		}
	}

	[Serializable]
	public class BarcodeIdentificationSearchCriteria : IdentificationSearchCriteria
	{
		private BarcodeSymbology _symbology;

		public BarcodeSymbology Symbology
		{
			get { return _symbology; }
			set { _symbology = value; }
		}
	}

	[Serializable]
	public class MagnetIdentificationSearchCriteria : IdentificationSearchCriteria
	{
		private MagnetRecordingType _symbology;

		public MagnetRecordingType Symbology
		{
			get { return _symbology; }
			set { _symbology = value; }
		}
	}

	[Serializable]
	public class RfidIdentificationSearchCriteria : IdentificationSearchCriteria
	{
	}

	[Serializable]
	public class CreditCardIdentificationSearchCriteria : IdentificationSearchCriteria
	{
		private string _cardType;
		private string _maskedNumber;

		public string CardType
		{
			get { return _cardType; }
			set { _cardType = value; }
		}

		public string MaskedNumber
		{
			get { return _maskedNumber; }
			set { _maskedNumber = value; }
		}
	}

	[Serializable]
	public class GenericIdentificationSearchCriteria : IdentificationSearchCriteria
	{
		private string _type;
		private string _subType;
		private string _externalId;

		public string Type
		{
			get { return _type; }
			set { _type = value; }
		}

		public string SubType
		{
			get { return _subType; }
			set { _subType = value; }
		}

		public string ExternalId
		{
			get { return _externalId; }
			set { _externalId = value; }
		}
	}

	[Serializable]
	public class LicensePlateIdentificationSearchCriteria : IdentificationSearchCriteria
	{
		private string _licenseType;
		private CountryCode _countryCode;
		private string _province;
		private string _vehicle;

		public string LicenseType
		{
			get { return _licenseType; }
			set { _licenseType = value; }
		}

		public CountryCode CountryCode
		{
			get { return _countryCode; }
			set { _countryCode = value; }
		}

		public string Province
		{
			get { return _province; }
			set { _province = value; }
		}

		public string Vehicle
		{
			get { return _vehicle; }
			set { _vehicle = value; }
		}
	}

	[Serializable]
	public class DataCarrierDescriptorSearchCriteria : IdentificationSearchCriteria
	{
		private uint _chipId;
		private uint _luhnNumber;

		public uint ChipId
		{
			get { return _chipId; }
			set { _chipId = value; }
		}

		public uint LuhnNumber
		{
			get { return _luhnNumber; }
			set { _luhnNumber = value; }
		}
	}

	/// <summary>
	/// Symbology of a printed barcode.
	/// </summary>
	public enum BarcodeSymbology
	{
		Undefined = 0,
		Interleaved2Of5,
		Code2of5InterleavedGS1,
		Code39,
		Code128,
		Ean
	}

	/// <summary>
	/// Recording format of a magnetic stripe.
	/// </summary>
	public enum MagnetRecordingType
	{
		Unknown = 0,
		ISO,
		Schlumberger,
		SD440,
		SD450,
		Hico,
		ascii
	}

	/// <summary>
	/// Country of a license plate; None when not known.
	/// </summary>
	public enum CountryCode
	{
		None = 0
	}
}
