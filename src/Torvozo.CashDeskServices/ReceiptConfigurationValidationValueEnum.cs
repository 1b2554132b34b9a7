/*
 * Results of checking a receipt configuration, with AllIsOK at 0 and Valid as an alias of it. One
 * member each follows for the automatic receipt, the on-demand receipt and the comment settings,
 * at 1 to 3.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- ReceiptConfigurationValidationValueEnum --------------------------
	public enum ReceiptConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		BadAutomaticReceipt,
		BadOnDemandReceipt,
		BadComment,
		Valid = AllIsOK,
		InvalidValues,
		ConfigurationModificationRefused,
		ShiftManagingModificationRefused,
	} //ReceiptConfigurationValidationValueEnum
}
