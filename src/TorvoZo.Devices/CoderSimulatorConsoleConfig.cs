/*
 * Keeps a serializable list of tray configurations for the console coder simulator and exposes it
 * through the TrayConfigs override. AssignTrayConfigs replaces the whole list, while
 * AssignTicketMediaToTray either updates the media of a matching tray or appends a new tray entry.
 */
using System;
using System.Collections.Generic;
using TorvoZo.Common;
using TorvoZo.Common.Ticketing;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.Devices
{
	#region CoderSimulatorConsoleConfig
	/// <summary>
	/// Configuration data for the console coder simulator object.
	/// </summary>
	[Serializable]
	public class CoderSimulatorConsoleConfig : CoderSimulatorConfig
		{
		#region construction
		public CoderSimulatorConsoleConfig(string name, string description) : base(name, description)
		{}
		public CoderSimulatorConsoleConfig() : base("Coder Simulator")
		{}
		#endregion

		#region properties
		/// <summary>
		/// Returns the backing list itself rather than a copy, so an enumeration reflects later
		/// assign calls.
		/// </summary>
		public override IEnumerable<TrayConfig> TrayConfigs
			{
			get { return _trayConfigs; }
			}
		#endregion properties

		[SuppressMessage("Microsoft.Design", "CA1002:DoNotExposeGenericLists")]
		public void AssignTrayConfigs(List<TrayConfig> trayConfigs)
			{
			// Clearing first makes this a replacement rather than a merge.
			_trayConfigs.Clear();
			_trayConfigs.AddRange(trayConfigs);
			}

		public void AssignTicketMediaToTray(TicketPosition trayId, TicketMedia ticketMedia)
			{
			TrayConfig trayConfig = null;
			foreach (TrayConfig nextTrayConfig in _trayConfigs)
				{
				// Only the first tray with a matching position is updated, and any later
				// duplicates keep their media.
				if (nextTrayConfig.Tray == trayId)
					{
					trayConfig = nextTrayConfig;
					break;
					}
				}
			if (trayConfig != null)
				{
				trayConfig.TicketMedia = ticketMedia;
				}
			else
				{
				// No tray exists at that position yet, so one is created with a generated
				// description and appended.
				trayConfig = new TrayConfig(trayId, "tray config for " + trayId.ToString(), ticketMedia);
				_trayConfigs.Add(trayConfig);
				}
			}


		#region fields
		private List<TrayConfig> _trayConfigs = new List<TrayConfig>();

		#endregion fields
		}
	#endregion CoderSimulatorConfig
	}
