using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- ProductTypeFilterEnum --------------------------
	[Flags]
	public enum ProductTypeFilterEnum
	{
		/// <summary>
		/// Any is 0, so it sets no bits and is not matched by a HasFlag-style test.
		/// </summary>
		Any = 0x0000,
		Merchandise = 0x0001,
		Ticket = 0x0002,
		Package = 0x0004,
	} //ProductTypeFilterEnum
}
