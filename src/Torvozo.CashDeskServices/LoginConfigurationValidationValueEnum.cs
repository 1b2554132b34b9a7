/*
 * Results of checking the autologon settings: AllIsOK is 0, and each other member names one
 * autologon setting, numbered 1 to 5.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- LoginConfigurationValidationValueEnum --------------------------
	public enum LoginConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		BadAutologonSaleProfile,
		BadAutologonSaleProfilePassword,
		BadAutologonUser,
		BadAutologonUserPassword,
		BadAutologonLoginMode,
	} //LoginConfigurationValidationValueEnum
}
