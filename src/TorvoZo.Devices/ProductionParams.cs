/*
 * Holds serializable settings for one production run: eject behaviour and position, stripe data,
 * cancel confirmation, and manual feed and remove timeouts. Eject is a boolean view over
 * TicketEjectOptions and shares its field. ToString flattens all of this into one log line.
 */
using System;
using System.Text;

namespace TorvoZo.Devices
{
    [Serializable]
	public class ProductionParams : ProductionParamsBase
	{
		private bool _multiProduction;
		private TicketStripe _ticketStripe;
		private bool _confirmCancelation;
		private int _manualFeedTimeout;
		private int _manualRemoveTimeout;

		/// <summary>
		/// Defaults to NoEject, so Eject reads false unless set.
		/// </summary>
		private TicketEjectOptions _ejectOptions = TicketEjectOptions.NoEject;

		/// <summary>
		/// Null means no position is given for this run; ToString prints it as "(as configured)".
		/// </summary>
		private TicketPosition? _ejectPosition = null;

		public ProductionParams()
		{
		}

		public ProductionParams(TicketEjectOptions ejectOptions)
		{
			_ejectOptions = ejectOptions;
		}

		public bool Eject
		{
			get
			{
				// True whenever the DuringPrint flag is set, whatever other flags are set too.
				return ( (_ejectOptions & TicketEjectOptions.DuringPrint) != 0 );
			}

			set
			{
				// Assigns the whole value, so setting Eject clears any other flags held in
				// TicketEjectOptions.
				if (value)
				{
					_ejectOptions = TicketEjectOptions.DuringPrint;
				}
				else
				{
					_ejectOptions = TicketEjectOptions.NoEject;
				}
			}
		}

		public TicketEjectOptions TicketEjectOptions
		{
			get
			{
				return _ejectOptions;
			}
			set
			{
				_ejectOptions = value;
			}
		}

		public TicketPosition? TicketEjectPosition
		{
			get
			{
				return _ejectPosition;
			}
			set
			{
				_ejectPosition = value;
			}
		}



        [Obsolete("use property 'TicketfeedParams.FeedOptions' with value 'FeedOptions.PrepareNextCard' instead!")]
		public bool MultiProduction
		{
			get
			{
				return _multiProduction;
			}

			set
			{
				_multiProduction = value;
			}
		}

		public TicketStripe TicketStripe
		{
			get
			{
				return _ticketStripe;
			}

			set
			{
				_ticketStripe = value;
			}
		}

		public bool ConfirmCancelation
		{
			get
			{
				return _confirmCancelation;
			}

			set
			{
				_confirmCancelation = value;
			}
		}

		/// <summary>
		/// Stored as given with no unit or range check here.
		/// </summary>
		public int ManualFeedTimeout
		{
			get
			{
				return _manualFeedTimeout;
			}

			set
			{
				_manualFeedTimeout = value;
			}
		}

		public int ManualRemoveTimeout
		{
			get
			{
				return _manualRemoveTimeout;
			}

			set
			{
				_manualRemoveTimeout = value;
			}
		}

		public override string ToString()
		{
			var sb = new StringBuilder();

			sb.Append("ProductionParams {");

			sb.Append(", ConfirmCancelation=");
			sb.Append(_confirmCancelation.ToString());

			// Derived the same way as the Eject getter, so Eject and EjectOptions are both
			// printed.
			var eject = (_ejectOptions & TicketEjectOptions.DuringPrint) != 0;
			sb.Append(", Eject=");
			sb.Append(eject.ToString());

			sb.Append(", TicketEjectPosition=");
			if (_ejectPosition.HasValue)
			{
			    sb.Append(_ejectPosition.Value.ToString());
			}
			else
			{
			    sb.Append("(as configured)");
			}

		    sb.Append(", EjectOptions=");
			sb.Append(_ejectOptions.ToString());

			sb.Append(", ManualFeedTimeout=");
			sb.Append(_manualFeedTimeout.ToString());

			sb.Append(", ManualRemoveTimeout=");
			sb.Append(_manualRemoveTimeout.ToString());

			// The stripe block is written only when a stripe is set; a null stripe leaves it out
			// entirely.
			if (_ticketStripe != null)
			{
				sb.Append(", TicketStripe {");
				sb.Append("Length=");
				sb.Append(_ticketStripe.Length.ToString());
				sb.Append(", Current=");
				sb.Append(_ticketStripe.Current.ToString());
				sb.Append("}");
			}

			sb.Append("} ");

			return sb.ToString();
		}
	}
}
