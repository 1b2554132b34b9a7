/*
 * Whether issuing runs automatically at the end of each operation or at the end of the
 * transaction.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingAutomaticModeEnum --------------------------
	public enum IssuingAutomaticModeEnum
	{
		AutomaticEndOfOperation = 0,
		AutomaticEndOfTransaction = 1,
		/// <summary>
		/// Operation and Transaction are aliases with the same values, 0 and 1.
		/// </summary>
		Operation = AutomaticEndOfOperation,
		Transaction = AutomaticEndOfTransaction,
	} //IssuingAutomaticModeEnum
}
