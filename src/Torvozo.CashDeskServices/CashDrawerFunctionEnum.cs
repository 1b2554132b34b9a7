/*
 * One cash drawer function; OpenCashDrawer is an alias sharing ManualOpening's value zero.
 */
namespace Torvozo.CashDeskServices
{
	public enum CashDrawerFunctionEnum
	{
		ManualOpening,
		OpenCashDrawer = ManualOpening,
	}
}
