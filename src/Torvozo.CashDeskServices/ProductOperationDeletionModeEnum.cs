/*
 * How a product operation is taken out of a transaction: Unknown 0, Remove 1 or Cancel 2.
 * ITransactionService.GetProductOperationDeletionMode returns it as a nullable.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- ProductOperationDeletionModeEnum --------------------------
	public enum ProductOperationDeletionModeEnum
	{
		Unknown = 0,
		Remove = 1,
		Cancel = 2,
		/// <summary>
		/// The refund names alias Remove and Cancel and add no values of their own.
		/// </summary>
		TransactionEndCaptureRestrictedRefund = Remove,
		CancellationRestrictedRefund = Cancel,
	} //ProductOperationDeletionModeEnum
}
