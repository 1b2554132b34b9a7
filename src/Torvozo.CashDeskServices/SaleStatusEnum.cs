/*
 * Booking status of a sale, every value explicit. Values 1 to 7 cover booking, cancellation and
 * correction together with their transferred or rejected outcomes, and 8 and 9 the specific
 * states.
 */
namespace Torvozo.CashDeskServices
{
	//----------------------- CashDesk.SaleStatusEnum ------------------------
	public enum SaleStatusEnum
	{
		// General 
		NoStatus = 0,
		Booked = 1,
		BookedAndTransferred = 2,
		BookedAndRejected = 3,
		Canceled = 4,
		CanceledAndTransferred = 5,
		CanceledAndRejected = 6,
		Corrected = 7,
		// Specific 
		Reserved = 8,
		Pending = 9,
	} //SaleStatusEnum
}
