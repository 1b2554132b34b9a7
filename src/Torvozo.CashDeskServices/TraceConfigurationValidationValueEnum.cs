/*
 * Results of checking the trace settings: AllIsOK (0, also named Ok) or BadEMailAddress (1).
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- TraceConfigurationValidationValueEnum --------------------------
	public enum TraceConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		BadEMailAddress,
		Ok = AllIsOK,
	} //TraceConfigurationValidationValueEnum
}
