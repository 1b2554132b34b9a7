/*
 * Ways an invoice is produced. Only the first four have explicit numbers and the rest follow on,
 * so Immediat is 4 and Never is 10.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- InvoiceProductionModeEnum --------------------------
	public enum InvoiceProductionModeEnum
	{
		None = 0,
		Print = 1,
		Email = 2,
		EmailOrPrint = 3,
		Immediat,
		WhenSynchronized,
		PrintOnTransactionEnd,
		OnDemand,
		Nothing,
		EmailAndPrint,
		Never,
	} //InvoiceProductionModeEnum
}
