/*
 * Three settings for automatic invoicing: never, always, or asked.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- InvoiceAutomaticModeEnum --------------------------
	public enum InvoiceAutomaticModeEnum
	{
		Never = 0,
		Always = 1,
		Asked = 2,
	} //InvoiceAutomaticModeEnum
}
