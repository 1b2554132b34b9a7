using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Client base of the ticket reader family (SD805, KeyDetector.Gate, MobileReader.Gate).
	/// </summary>
	public abstract class TicketReaderFamilyDevice : ClientDevice
	{
		protected TicketReaderFamilyDevice()
		{
		}
	}
}
