using System;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Event data for a ticket detected at a position of a device.
	/// </summary>
	public class TicketDetectedEventArgs : EventArgs
	{
		#region class-management
		public TicketDetectedEventArgs()
		{
		}

		/// <summary>
		/// Device stays null here and in the parameterless constructor.
		/// </summary>
		public TicketDetectedEventArgs(TicketPosition position)
		{
			TicketPosition = position;
		}

		/// <summary>
		/// Only this constructor requires a device; the Device setter still accepts null.
		/// </summary>
		public TicketDetectedEventArgs(IDevice device, TicketPosition position)
		{
			if (device == null)
				throw new ArgumentNullException("device");

			Device = device;
			TicketPosition = position;
		}
		#endregion

		#region properties
		/// <summary>
		/// The position where the ticket has been detected.
		/// </summary>
		public TicketPosition TicketPosition { get; set; }

		/// <summary>
		/// The device which detected the ticket.
		/// </summary>
		public IDevice Device { get; set; }

		/// <summary>
		/// The read antenna at which the ticket has been detected, if known.
		/// </summary>
		public DataCarrierReadWritePosition? ReadAntenna { get; set; }
		#endregion
	}
}
