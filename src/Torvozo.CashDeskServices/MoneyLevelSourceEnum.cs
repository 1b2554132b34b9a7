/*
 * Where a money level comes from: none, cashier, point of sale or server, 0 to 3.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- MoneyLevelSourceEnum --------------------------
	public enum MoneyLevelSourceEnum
	{
		None = 0,
		Cashier = 1,
		PointOfSale = 2,
		Server = 3,
	} //MoneyLevelSourceEnum
}
