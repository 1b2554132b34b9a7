/*
 * Limits on a transaction: None at 0 or Shift at 1.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- TransactionLimitationEnum --------------------------
	public enum TransactionLimitationEnum
	{
		None = 0,
		Shift = 1,
	} //TransactionLimitationEnum
}
