using System;

namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingDeviceCapabilityEnum --------------------------
	[Flags]
	public enum IssuingDeviceCapabilityEnum
	{
		/// <summary>
		/// Flags: a device reports its capabilities as a combination of these bits, with None (0)
		/// when it reports none.
		/// </summary>
		None = 0x0000,
		CleanThermoHead = 0x0001,
		TestThermoHead = 0x0002,
		UpdateFirmware = 0x0004,
		CanCleanThermoHead = CleanThermoHead,
		CanTestThermoHead = TestThermoHead,
		CanUpdateFirmware = UpdateFirmware,
		// No issuing device answers (the default service) or it reports no capability.
		NotAvailable = None,
	} //IssuingDeviceCapabilityEnum
}
