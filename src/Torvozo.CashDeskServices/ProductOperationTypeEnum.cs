namespace Torvozo.CashDeskServices
{
	//------------------------- ProductOperationTypeEnum --------------------------
	public enum ProductOperationTypeEnum
	{
		/// <summary>
		/// Marks an operation as a sale (0) or a cancellation (1).
		/// </summary>
		Sale = 0,
		Cancellation = 1,
		DirectSalesCopy,
		// The same two kinds under the names the callers give them.
		Sales = Sale,
		Issue = Sale,
		NormalSale = Sale,
		Debit = Sale,
		Cancelled = Cancellation,
		Cancel = Cancellation,
		Refund = Cancellation,
		Return = Cancellation,
		Credit = Cancellation,
	} //ProductOperationTypeEnum
}
