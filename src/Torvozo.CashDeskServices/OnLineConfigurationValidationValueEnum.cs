/*
 * Results of checking the online connection settings, grouped into standard configuration,
 * extended configuration, client and key-login members. All but AllIsOK (0) are numbered
 * implicitly, starting from CheckConfiguration at 1.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- OnLineConfigurationValidationValueEnum --------------------------
	public enum OnLineConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		CheckConfiguration,
		StandardConfigurationNotSupported,
		BadStandardConfigurationServer,
		BadStandardConfigurationPortNumber,
		StandardConfigurationSecuredProtocolNotSupported,
		BadStandardConfigurationTimeout,
		BadStandardConfigurationServices,
		/// <summary>
		/// The extended members mirror the standard ones, from ExtendedConfigurationNotSupported at
		/// 8 to BadExtendedConfigurationServices at 13.
		/// </summary>
		ExtendedConfigurationNotSupported,
		BadExtendedConfigurationServer,
		BadExtendedConfigurationPortNumber,
		ExtendedConfigurationSecuredProtocolNotSupported,
		BadExtendedConfigurationTimeout,
		BadExtendedConfigurationServices,
		/// <summary>
		/// Client members run from 14 to 16, BadPointOfSale is 17, and the key-login members are 18
		/// to 20.
		/// </summary>
		BadClientShortName,
		BadClientUserShortName,
		BadClientUserPassword,
		BadPointOfSale,
		KeyLoginNotSupported,
		BadKeyLoginReaderType,
		BadKeyLoginPort,
	} //OnLineConfigurationValidationValueEnum
}
