/*
 * Keeps a GUI coder simulator's tray configurations in one private list, which AssignTrayConfigs
 * replaces as a whole and AssignTicketMediaToTray updates or extends one tray at a time.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Configuration of coder simulator for gui.
	/// </summary>
	[System.Serializable]
	public class CoderSimulatorGuiConfig
		: CoderSimulatorConfig
	{
		List<TrayConfig> _trayConfigs = new List<TrayConfig>();

		public CoderSimulatorGuiConfig(string name, string description)
			: base(name, description)
		{
		}

		public CoderSimulatorGuiConfig()
			: base("Coder Simulator")
		{ }


		public override IEnumerable<TrayConfig> TrayConfigs
		{
			// Returns the live list, so later assignments show through to enumerators already
			// held.
			get { return _trayConfigs; }
		}

		/// <summary>
		/// Assign a list of tray configurations.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1002:DoNotExposeGenericLists")]
		public void AssignTrayConfigs(List<TrayConfig> trayConfigs)
		{
			// Clearing first drops every earlier tray, so the list holds only the given entries.
			_trayConfigs.Clear();
			_trayConfigs.AddRange(trayConfigs);
		}

		/// <summary>
		/// Assign a ticket media to a tray.
		/// </summary>
		public void AssignTicketMediaToTray(TicketPosition trayId, TorvoZo.Common.Ticketing.TicketMedia ticketMedia)
		{
			TrayConfig trayConfig = null;
			// Linear search; if trays repeat, only the first match is updated.
			foreach (TrayConfig elem in _trayConfigs)
			{
				if (elem.Tray == trayId)
				{
					trayConfig = elem;
					break;
				}
			}

			if (trayConfig != null)
			{
				trayConfig.TicketMedia = ticketMedia;
				return;
			}

			// No tray matched, so a new entry is appended with a generated description.
			trayConfig = new TrayConfig(trayId, "tray config for " + trayId.ToString(), ticketMedia);
			_trayConfigs.Add(trayConfig);
		}
	}
}
