/*
 * Kinds of product; 0 to 2 are explicit and ZoneProduct to TransferableTicket follow as 3 to 8.
 * These are plain values, not bits like ProductTypeFilterEnum.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- ProductTypeEnum --------------------------
	public enum ProductTypeEnum
	{
		Merchandise = 0,
		Ticket = 1,
		Package = 2,
		ZoneProduct,
		CountingProduct,
		PlainProduct,
		Card,
		Voucher,
		TransferableTicket,
	} //ProductTypeEnum
}
