/*
 * Bit flags for the answers or actions available while handling an issuing status. Each member
 * other than None is a single bit from 0x0001 to 0x2000, so several can be combined: Retry |
 * Cancel is 0x0003.
 */
using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingStatusManagementModeEnum --------------------------
	[Flags]
	public enum IssuingStatusManagementModeEnum
	{
		None = 0x0000,
		Retry = 0x0001,
		Cancel = 0x0002,
		CancelWithMessage = 0x0004,
		Yes = 0x0008,
		No = 0x0010,
		OK = 0x0020,
		/// <summary>
		/// The waiting states are bits too, so they can be set together with answer flags such as
		/// OK (0x0020).
		/// </summary>
		WaitForDeviceWarmingUp = 0x0040,
		ContinueIgnoreNoCanceler = 0x0080,
		ContinueIgnoreCanceler = 0x0100,
		BlockCanceler = 0x0200,
		AskForManualFeeding = 0x0400,
		IgnoreAskForManualFeeding = 0x0800,
		WaitForCodingUnitReady = 0x1000,
		Acknowledged = 0x2000,
	} //IssuingStatusManagementModeEnum
}
