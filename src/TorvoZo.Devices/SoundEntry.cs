using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Entry of imported waveform, frequency and duration.
	/// </summary>
	[Serializable()]
	public class SoundEntry 
	{
		/// <summary>
		/// Attulated frequency value in Hz.
		/// </summary>
		private int frequency;
		/// <summary>
		/// To identify frequency changed.
		/// </summary>
		[NonSerialized]private EventHandler frequencyChanged;
		/// <summary>
		/// Attulated duration value in ms.
		/// </summary>
		private int duration;
		/// <summary>
		/// To identify duration changed.
		/// </summary>
		[NonSerialized]private EventHandler durationChanged;
		/// <summary>
		/// Event implementation.
		/// </summary>
		public event EventHandler FrequencyChanged 
		{
			// Handler fields are not serialized, so a deserialized instance starts with no
			// subscribers.
			add 
			{
				// Handler lists and values share the instance's own monitor.
				lock (this) 
				{
					frequencyChanged += value;
				}
			}
			remove 
			{
				lock (this) 
				{
					frequencyChanged -= value;
				}
			}
		}
		/// <summary>
		/// Event implementation.
		/// </summary>
		public event EventHandler DurationChanged 
		{
			add 
			{
				lock (this) 
				{
					durationChanged += value;
				}
			}
			remove 
			{
				lock (this) 
				{
					durationChanged -= value;
				}
			}
		}
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="frequency">Initial frequency.</param>
		/// <param name="duration">Initial duration.</param>
		public SoundEntry(int frequency, int duration) 
		{
			this.frequency = frequency;
			this.duration = duration;
		}
		/// <summary>
		/// Frequency property get/set.
		/// </summary>
		public int Frequency 
		{
			get 
			{
				lock (this) 
				{
					return frequency;
				}
			}
			set 
			{
				lock (this) 
				{
					// The event fires on every set, even when the value is unchanged, and inside
					// the lock, so handlers run while holding it.
					frequency = value;
					OnFrequencyChanged(new EventArgs());
				}
			}
		}
		/// <summary>
		/// Duration property get/set.
		/// </summary>
		public int Duration 
		{
			get 
			{
				lock (this) 
				{
					return duration;
				}
			}
			set 
			{
				lock (this) 
				{
					// As with Frequency, the event fires on every set and inside the lock.
					duration = value;
					OnDurationChanged(new EventArgs());
				}
			}
		}
		/// <summary>
		/// Event raising.
		/// </summary>
		protected void OnFrequencyChanged(EventArgs e) 
		{
			// Runs on the setter's thread. A throwing handler escapes the setter after the new
			// value is already stored.
			if (this.frequencyChanged != null) 
			{
				this.frequencyChanged(this, e);
			}
		}
		/// <summary>
		/// Event raising.
		/// </summary>
		protected void OnDurationChanged(EventArgs e) 
		{
			if (this.durationChanged != null) 
			{
				this.durationChanged(this, e);
			}
		}
	}
}
