namespace Torvozo.CashDeskPresentationLayer
{
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using Torvozo.PresentationLayer;
	using TorvoZo.Windows.Forms;

	/// <summary>
	/// Provides the TraceConfiguration window with its data.
	/// </summary>
	public class TraceConfigurationWindowManager : SecondaryWindowManager, ITraceConfigurationWindowManager
	{		
		#region Fields

		private TraceLevel _traceLevel;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="TraceConfigurationWindowManager"/> class.
		/// </summary>
		public TraceConfigurationWindowManager() : base()
		{
			Size = PresentationLayerHelper.cSecondaryWindowBigSize;
		}

		#endregion

		#region ITraceConfigurationWindowManager Members

		/// <summary>
		/// Gets or sets the selected trace level.
		/// </summary>
		public virtual TraceLevel TraceLevel
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _traceLevel;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}

				_traceLevel = value;
				// Raised on every set, even for an unchanged value; FormTraceConfiguration listens
				// for the name "TraceLevel".
				OnPropertyChanged(new PropertyChangedEventArgs("TraceLevel"));
			}
		}

		/// <summary>
		/// Returns True, if the trace configuration is valid.
		/// </summary>
		/// <returns>True, if the trace configuration is valid.</returns>
		public virtual bool IsTraceConfigurationValid()
		{
			if (Disposed)
			{
				throw new ObjectDisposedException(GetType().Name);
			}

			// Always true here, so OK never keeps FormTraceConfiguration open unless an override
			// returns false.
			return true;
		}

		#endregion
	}
}
