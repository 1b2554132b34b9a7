/*
 * Paper feed positions as bit flags; values combine with bitwise OR, Undefined being zero.
 */
using System;
namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// FeedPositionEnum.
	/// </summary>
	[Flags]
	public enum FeedPositionEnum
	{
        Undefined = 0,
		Tray1 = 1,
		Tray2 = 2,
        Tray3 = 4,
		Manual = 8,

		Leporello1 = 16,
		Leporello2 = 32
	}
}
