/*
 * Kinds of media a product can be issued on, with Unknown at 0.
 * IProductOperationService.GetPreferredIssuingMediaType returns this type as a nullable.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingMediaTypeEnum --------------------------
	public enum IssuingMediaTypeEnum
	{
		Unknown = 0,
		Keycard = 1,
		Barcode = 2,
		Swatch = 3,
		/// <summary>
		/// None is an alias of Unknown, 0.
		/// </summary>
		None = Unknown,
		NotSet,
		MagneticStripe,
		ChipCard,
		RFIDCard,
		ProximityCard,
		Card,
		Voucher,
		TransferableVoucher,
	} //IssuingMediaTypeEnum
}
