/*
 * Results of checking payment terminal settings, with AllIsOK at 0 and Valid as an alias of it.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- PaymentTerminalConfigurationValidationValueEnum --------------------------
	public enum PaymentTerminalConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		BadCommunicationChannel,
		BadDeviceId,
		Valid = AllIsOK,
		InvalidValues,
		ConfigurationModificationRefused,
	} //PaymentTerminalConfigurationValidationValueEnum
}
