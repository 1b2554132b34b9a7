/*
 * Modes for cancelling a whole transaction through IShiftService.CancelTransaction. They are plain
 * values, not bits, so OnlyOperationsAndUseCancellationReasons is its own value 7, not a
 * combination of 5 and 6.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- TransactionCancellationModeEnum --------------------------
	public enum TransactionCancellationModeEnum
	{
		CancelAll = 0,
		CancelOnlyProducts = 1,
		NegativeSalesAll = 2,
		NegativeSalesOnlyProducts = 3,
		Cancel,
		UseCancellationReasons,
		OnlyOperations,
		OnlyOperationsAndUseCancellationReasons,
	} //TransactionCancellationModeEnum
}
