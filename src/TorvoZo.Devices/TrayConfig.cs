/*
 * Describes one ticket tray for serialization: its position, a free-text description and the
 * ticket media it holds. The constructors and the Tray setter accept only Tray1 to Tray3 and
 * Leporello1 or Leporello2, and the description and media can never be null.
 */
using System;
using System.Xml.Serialization;

using TorvoZo.Common.Ticketing;

namespace TorvoZo.Devices
{
	#region TrayConfig

	// -------------------- Class TrayConfig ---------------------------------

	[Serializable]
	public class TrayConfig
	{
		/// <summary>
		/// Leaves the field defaults: Tray1, an empty description and a new TicketMedia.
		/// </summary>
		private TrayConfig()
		{
		}

		public TrayConfig(TicketPosition trayPosition, String trayDescription, TicketMedia ticketMedia)
		{
			// Any other TicketPosition throws ArgumentException, and only after that are the null
			// checks run.
			if (trayPosition != TicketPosition.Tray1 && trayPosition != TicketPosition.Tray2 && trayPosition != TicketPosition.Tray3 && trayPosition != TicketPosition.Leporello1 && trayPosition != TicketPosition.Leporello2)
			{
				throw new ArgumentException("tray");
			}
			if (trayDescription == null)
			{
				throw new ArgumentNullException("trayDescription");
			}
			if (ticketMedia == null)
			{
				throw new ArgumentNullException("ticketMedia");
			}
			_trayPosition = trayPosition;
			_trayDescription = trayDescription;
			_ticketMedia = ticketMedia;
		}

		/// <summary>
		/// Without a media argument, the field keeps its initializer (a new TicketMedia), so
		/// TicketMedia is never null.
		/// </summary>
		public TrayConfig(TicketPosition trayPosition, String trayDescription)
		{
			if (trayPosition != TicketPosition.Tray1 && trayPosition != TicketPosition.Tray2 && trayPosition != TicketPosition.Tray3 && trayPosition != TicketPosition.Leporello1 && trayPosition != TicketPosition.Leporello2)
			{
				throw new ArgumentException("Tray");
			}
			if (trayDescription == null)
			{
				throw new ArgumentNullException("trayDescription");
			}
			_trayPosition = trayPosition;
			_trayDescription = trayDescription;
		}

		public TicketPosition Tray
		{
			get 
			{ 
				return _trayPosition; 
			}
			set 
			{ 
				// Accepts the same five positions as the constructors.
				if (value != TicketPosition.Tray1 && value != TicketPosition.Tray2 && value != TicketPosition.Tray3 && value != TicketPosition.Leporello1 && value != TicketPosition.Leporello2)
				{
					throw new ArgumentException("invalid ticket position for tray definition", "value");
				}
				_trayPosition = value; 
			}
		}

		public String TrayDescription
		{
			get 
			{ 
				return _trayDescription; 
			}
			set 
			{ 
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				_trayDescription = value; 
			}
		}

		public TicketMedia TicketMedia
		{
			get 
			{ 
				return _ticketMedia; 
			}
			set 
			{ 
				if (value == null)
				{
					throw new ArgumentNullException("value");
				}
				_ticketMedia = value; 
			}
		}

		
		#region members and constants
 
		/// <summary>
		/// Field initializers run before any constructor body, so these defaults apply to every
		/// instance.
		/// </summary>
		private TicketPosition _trayPosition = TicketPosition.Tray1;
		private String _trayDescription = String.Empty;
		private TicketMedia _ticketMedia = new TicketMedia();

		#endregion
	}
	#endregion
}
