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
		Cancelled,
		Refund,
		Credit,
		Debit,
		Cancel,
		NormalSale,
		Return,
		DirectSalesCopy,
		Issue,
		Sales = Sale,
	} //ProductOperationTypeEnum
}
