/*
 * Bit flags choosing which products a cancellation covers and how, as passed to
 * ITransactionService.CancelProductOperation. Each member is one bit, so IssuedProducts |
 * NotIssuedProducts is 0x0003. No member is 0, so a value of 0 has no name.
 */
using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- ProductCancellationModeEnum --------------------------
	[Flags]
	public enum ProductCancellationModeEnum
	{
		IssuedProducts = 0x0001,
		NotIssuedProducts = 0x0002,
		IncludeAdditionalProductsIssuedSeparately = 0x0004,
		Explicit = 0x0008,
		UseCancellationReasonOrVoid = 0x0010,
		Undelivered = 0x0020,
		Normal = 0x0040,
		WithoutIssuing = 0x0080,
	} //ProductCancellationModeEnum
}
