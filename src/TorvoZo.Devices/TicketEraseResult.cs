using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// The results of an erase operation: Just additional ejection params.
	/// </summary>
	[Serializable]
	public class TicketEraseResult
	{
		/// <summary>
		/// False unless set, so a new instance reports that no ejection took place.
		/// </summary>
		private bool _ejected;

		/// <summary>
		/// Initializes the class.
		/// </summary>
		public TicketEraseResult ()
		{
		}

		/// <summary>
		/// Gets or sets whether the ticket is ejected after the operation.
		/// </summary>
		public bool Ejected
		{
			get
			{
				return _ejected;
			}
			set
			{
				_ejected = value;
			}
		}
	}
}
