/*
 * Internal holder for a single settable value, ContrastBlack.
 */
using TorvoZo.Diagnostics;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
	#region private implementation: class EvolisPrinterStatusInfo
	class EvolisPrinterStatusInfo
	{
		public int ContrastBlack { get; set; }
	}
	#endregion
}
