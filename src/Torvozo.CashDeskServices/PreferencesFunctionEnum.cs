/*
 * A single preferences function, ConfigurationPreferences, at 0.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- PreferencesFunctionEnum --------------------------
	public enum PreferencesFunctionEnum
	{
		ConfigurationPreferences = 0,
	} //PreferencesFunctionEnum
}
