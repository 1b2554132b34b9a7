/*
 * Results of checking preferences; AllIsOK and Valid are both 0.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- PreferencesValidationValueEnum --------------------------
	public enum PreferencesValidationValueEnum
	{
		AllIsOK = 0,
		BadCheckOnLineStatusInMinutes,
		Valid = AllIsOK,
		InvalidValues,
	} //PreferencesValidationValueEnum
}
