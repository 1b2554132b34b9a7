using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- ProductCancellationModeEnum --------------------------
	[Flags]
	public enum ProductCancellationModeEnum
	{
		/// <summary>
		/// Flags with no zero member, so an empty combination has no name; any bits may be
		/// combined.
		/// </summary>
		IssuedProducts = 0x0001,
		NotIssuedProducts = 0x0002,
		IncludeAdditionalProductsIssuedSeparately = 0x0004,
	} //ProductCancellationModeEnum
}
