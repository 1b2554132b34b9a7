/*
 * Money functions: level, movement and correction, 0 to 2.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- MoneyFunctionEnum --------------------------
	public enum MoneyFunctionEnum
	{
		MoneyLevel = 0,
		MoneyMovement = 1,
		MoneyCorrection = 2,
	} //MoneyFunctionEnum
}
