/*
 * Results of checking an issuing configuration, with AllIsOK at 0 and the printer, port and server
 * problems after it.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingConfigurationValidationValueEnum --------------------------
	public enum IssuingConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		UseLocalPrinterIsNotSupported,
		BadPrinterType,
		BadPrinterPort,
		UseCoderSharingIsNotSupported,
		BadPrinterServer,
		/// <summary>
		/// IsValid and the three IsProvided names reuse earlier values; NoPortProvided follows
		/// IsProvidedServerWrong (5), so it is 6 and NoPrinterProvided is 7.
		/// </summary>
		IsValid = AllIsOK,
		IsProvidedPortWrong = BadPrinterPort,
		IsProvidedPrinterWrong = BadPrinterType,
		IsProvidedServerWrong = BadPrinterServer,
		NoPortProvided,
		NoPrinterProvided,
	} //IssuingConfigurationValidationValueEnum
}
