/*
 * Answers on whether a data carrier may be recycled, from AllIsOK (0, also named Recyclable) to
 * DenyRecycling (3).
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- RecycleDataCarrierValidationValueEnum --------------------------
	public enum RecycleDataCarrierValidationValueEnum
	{
		AllIsOK = 0,
		AskConfirmation,
		StopRecycleDataCarrierForAll,
		DenyRecycling,
		Recyclable = AllIsOK,
	} //RecycleDataCarrierValidationValueEnum
}
