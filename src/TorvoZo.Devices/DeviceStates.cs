/*
 * Carries state-change notifications for devices: a shared base records the sender and the local
 * time at creation, and each subclass wraps one state value that its ToString reports.
 * FirmwareUpdateChangedEventArgs stands apart, holding a settable update state and progress, and
 * is marked obsolete.
 */
using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Subclasses must pass a source through the protected constructor, because the parameterless
	/// one is private.
	/// </summary>
	public abstract class StateChangedEventArgs : EventArgs
	{
		private DateTime _time;
		private readonly object _source;

		/// <summary>
		/// Not reachable from subclasses, so every instance gets both a timestamp and a source.
		/// </summary>
		private StateChangedEventArgs()
		{
			// DateTime.Now is local time, taken when the event object is built rather than when it
			// is raised.
			this._time = DateTime.Now;
		}

		protected StateChangedEventArgs(object source)
		{
			this._time = DateTime.Now;
			this._source = source;
		}

		#region properties

		/// <summary>
		/// Writable, so a caller can replace the creation timestamp with the moment the state
		/// actually changed.
		/// </summary>
		public DateTime Time
		{
			get
			{
				return this._time;
			}
			set
			{
				this._time = value;
			}
		}

		public object Source
		{
			get
			{
				return this._source;
			}
		}

		#endregion
	}


	/// <summary>
	/// Report about the status of the hardware connection.
	/// </summary>
	public class PowerStateChangedEventArgs : StateChangedEventArgs
	{
		private PowerState _powerState;

		public PowerStateChangedEventArgs(object source, PowerState powerState)
			: base(source)	
		{
			this._powerState = powerState;
		}

		#region properties

		public PowerState PowerState
		{
			get
			{
				return this._powerState;
			}
		}

        /// <summary>
        /// True only for Online; every other power state counts as not connected.
        /// </summary>
        public bool IsConnected()
        {
            return (_powerState == PowerState.Online);
        }

		#endregion

		#region overrides

		/// <summary>
		/// Returns the enum member name, so the event text is the bare state name.
		/// </summary>
		public override string ToString()
			{
			return this._powerState.ToString();
			}

		#endregion
	}


	public class ActivityStateChangedEventArgs : StateChangedEventArgs
	{
        readonly DeviceBusyState _deviceBusyState;

        public ActivityStateChangedEventArgs(object source, DeviceBusyState deviceBusyState)
			: base(source)	
		{
			this._deviceBusyState = deviceBusyState;
		}

		#region properties

        public DeviceBusyState ActivityState
		{
			get
			{
                return this._deviceBusyState;
			}
		}
		#endregion	

		#region overrides
		public override string ToString()
			{
			return this._deviceBusyState.ToString();
			}

		#endregion
	}


	public class DeviceStateChangedEventArgs : StateChangedEventArgs
	{
		readonly DeviceState _deviceState;

		public DeviceStateChangedEventArgs(object source, DeviceState deviceState)
			: base(source)	
		{
			this._deviceState = deviceState;
		}

		#region properties

		public DeviceState DeviceState
		{
			get
			{
				return this._deviceState;
			}
		}
		#endregion	

		#region overrides
		public override string ToString()
			{
			return this._deviceState.ToString();
			}

		#endregion
	}


	[ Obsolete( "use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!" ) ]
    public class FirmwareUpdateChangedEventArgs : EventArgs
    {
        #region properties

        /// <summary>
        /// Defaults to Active, so the parameterless constructor describes an active update at
        /// progress 0.
        /// </summary>
        private FirmwareUpdateState _updateState = FirmwareUpdateState.Active;
        public FirmwareUpdateState UpdateState
        {
            get { return _updateState; }
            set { _updateState = value; }
        }

        private int _updateProgress;
        /// <summary>
        /// The range is not checked; any int is stored as given.
        /// </summary>
        public int UpdateProgress
        {
            get { return _updateProgress; }
            set { _updateProgress = value; }
        }

        #endregion


        #region constructors

        public FirmwareUpdateChangedEventArgs()
        {
        }

        public FirmwareUpdateChangedEventArgs(FirmwareUpdateState state, int progress)
        {
            _updateState = state;
            _updateProgress = progress;
        }

        #endregion

    }
}
