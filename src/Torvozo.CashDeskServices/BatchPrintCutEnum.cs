/*
 * Three granularities for cutting batch printouts: per ticket, product operation, order.
 */
namespace Torvozo.CashDeskServices
{
	public enum BatchPrintCutEnum
	{
		EveryTicket,
		ProductOperation,
		Order
	}
}
