/*
 * Kinds of money movement: in and out payments, and overage and shortage corrections, with None at
 * 0.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- MoneyMovementTypeEnum --------------------------
	public enum MoneyMovementTypeEnum
	{
		None = 0,
		InPayment = 1,
		OutPayment = 2,
		OverageCorrection = 3,
		ShortageCorrection = 4,
	} //MoneyMovementTypeEnum
}
