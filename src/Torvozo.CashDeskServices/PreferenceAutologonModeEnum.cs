/*
 * Autologon modes for preferences; here Adjustment is 1 and Consulting is 2, while in
 * LoginModeEnum they are 2 and 3.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- PreferenceAutologonModeEnum --------------------------
	public enum PreferenceAutologonModeEnum
	{
		Sale = 0,
		Adjustment = 1,
		Consulting = 2,
	} //PreferenceAutologonModeEnum
}
