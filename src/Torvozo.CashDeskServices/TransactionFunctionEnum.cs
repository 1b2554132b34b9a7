/*
 * Transaction functions whose right is asked through ITransactionService.GetTransactionRight.
 * Values 0 to 5 are explicit, and AddingProductOperationExtendedOnAdditionalData to
 * UseOrderVoucher follow as 6 to 9.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- TransactionFunctionEnum --------------------------
	public enum TransactionFunctionEnum
	{
		ManualCancellation = 0,
		AutomaticCancellation = 1,
		NegativeCancellation = 2,
		Discount = 3,
		EndOrderVoucher = 4,
		ExtendedProductOperationAdding = 5,
		AddingProductOperationExtendedOnAdditionalData,
		Sale,
		Cancel,
		UseOrderVoucher,
		/// <summary>
		/// UseExtendedProductOperationAdding aliases ExtendedProductOperationAdding, 5.
		/// </summary>
		UseExtendedProductOperationAdding = ExtendedProductOperationAdding,
		SaleCancellation,
		CancelTransaction,
	} //TransactionFunctionEnum
}
