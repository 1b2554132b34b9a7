/*
 * Bit flags selecting product types for IProductOperationService.GetProductsFromCategories. For
 * example, Merchandise | Ticket is 0x0003.
 */
using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- ProductTypeFilterEnum --------------------------
	[Flags]
	public enum ProductTypeFilterEnum
	{
		/// <summary>
		/// Any, and All below it, are 0, meaning no bit is set.
		/// </summary>
		Any = 0x0000,
		Merchandise = 0x0001,
		Ticket = 0x0002,
		Package = 0x0004,
		/// <summary>
		/// None is a bit of its own, 0x0008, so it differs from the zero value of Any and All.
		/// </summary>
		None = 0x0008,
		EntryLaneProductionProfile = 0x0010,
		ExitLaneProductionProfile = 0x0020,
		ReloadableProduct = 0x0040,
		All = Any,
		InstantProducts = 0x0080,
		QuantityProducts = 0x0100,
		DisplayProducts = 0x0200,
		Payment = 0x0400,
		ReturnMedium = 0x0800,
		Extension = 0x1000,
		Single = 0x2000,
	} //ProductTypeFilterEnum
}
