using System;
using TorvoZo.Common;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;

namespace TorvoZo.Devices
{
	/// <summary> description of what action will be exceuted externally</summary>
	/// <remarks>externally means: will not effect the object itself - this means after execution, the object stays
	/// in state before execution</remarks>
	[Serializable]
	public class SoundAction : DeviceAction, ICloneable
		{
		#region SoundSample
		/// <summary> the sound sample the simulator shall emit</summary>
		public enum SoundSample
			{
			/// <summary> 1850 Hz for 100 ms</summary>
			OneBeep,
			/// <summary> 1850 Hz for 100 ms - pause - 1850 Hz for 100 ms</summary>
			DoubleBeep,
			/// <summary> 1850 Hz for 100 ms - pause - 1850 Hz for 100 ms - pause - 1850 Hz for 100 ms</summary>
			TripleBeep,
			/// <summary> a "tschingderaa" sound:  4000 Hz for 100 ms - 5000 Hz for 100 ms - 6000 Hz for 100 ms - 5000 Hz for 100 ms - 4000 Hz for 100 ms - 3000 Hz for 100 ms</summary>
			Jingle,
			/// <summary> use entries in sounds property</summary>
			Custom 
			}
		#endregion SoundSample

		#region constructors
		/// <summary>
		/// Defaults to one custom entry of 2250 Hz for 200 ms, so Duration and Frequency have an
		/// entry to read.
		/// </summary>
		public SoundAction(string description) : base(description)
			{
			soundSample = SoundSample.Custom;
			sounds.Add(new SoundEntry(2250, 200));
			}

		public SoundAction(string name, string description) : base(name, description)
		{
			soundSample = SoundSample.Custom;
			sounds.Add(new SoundEntry(2250, 200));
		}

		/// <summary> the sound sample the simulator shall emit</summary>
		/// <param name="description"></param>
		/// <param name="frequency"></param>
		/// <param name="duration"></param>
		public SoundAction(string description, int frequency, int duration) : base(description)
			{
			soundSample = SoundSample.Custom;
			sounds.Add(new SoundEntry(frequency, duration));
			}

		/// <summary> the sound sample the simulator shall emit</summary>
		/// <param name="description"></param>
		/// <param name="sounds"></param>
		public SoundAction(string description, SoundEntryCollection sounds) : base(description)
			{
			soundSample = SoundSample.Custom;
			// The collection is stored by reference, not copied. Duration and Frequency read entry
			// 0, so they need at least one entry.
			this.sounds = sounds;
			}
		#endregion constructors

		#region properties
		SoundSample soundSample;
		/// <summary> sound pattern the simulator shall emit</summary>
		public SoundSample SoundType
			{
			get { return soundSample; }
			set
				{
				// Raised on every set, even when the value does not change.
				soundSample = value;
				OnSoundTypeChanged(new EventArgs());
				}
			}
		/// <summary>
		/// Handlers are not serialized; subscriptions are gone after deserialization.
		/// </summary>
		[NonSerialized]
		EventHandler soundTypeChanged;
		/// <summary> event is triggered when the property of any entry changes</summary>
		public event EventHandler SoundTypeChanged
			{
			add    
				{
				lock (this)
					{
					soundTypeChanged += value;
					}
				}               
			remove
				{
				lock (this)
					{
					soundTypeChanged -= value;
					}
				}               
			}
		/// <summary> duration in milliseconds</summary>
		public int Duration
			{
			// Always read from the custom entries, whatever SoundType is. With OneBeep and the
			// default entry this gives 200 ms, not 100 ms.
			get { return sounds[0].Duration; }
			}

		/// <summary> frequency in Hertz</summary>
		public int Frequency
			{
			get { return sounds[0].Frequency; }
			}
		
		protected void OnSoundTypeChanged(EventArgs e)
			{
			if (soundTypeChanged != null)
				{
				soundTypeChanged(this, e);
				}
			}
      
		/// <summary>
		/// Serialized with the action. Data saved without it leaves the field null, because field
		/// initializers do not run on deserialization.
		/// </summary>
		[OptionalField]
		SoundEntryCollection sounds = new SoundEntryCollection();
		/// <summary> get the sound entries for further use</summary>
		public SoundEntryCollection SoundEntries
			{
			// Builds a new collection on each call. Preset types ignore the custom entries.
			get 
				{
				SoundEntryCollection entries = new SoundEntryCollection();
				switch (SoundType)
					{
					case SoundSample.OneBeep:
						entries.Add(new SoundEntry(1850, 100));
						break;
					case SoundSample.DoubleBeep:
						entries.Add(new SoundEntry(1850, 100));
						entries.Add(new SoundEntry(1850, 100));
						break;
					case SoundSample.TripleBeep:
						entries.Add(new SoundEntry(1850, 100));
						entries.Add(new SoundEntry(1850, 100));
						entries.Add(new SoundEntry(1850, 100));
						break;
					case SoundSample.Jingle:
						entries.Add(new SoundEntry(4000, 100));
						entries.Add(new SoundEntry(5000, 100));
						entries.Add(new SoundEntry(6000, 100));
						entries.Add(new SoundEntry(5000, 100));
						entries.Add(new SoundEntry(4000, 100));
						entries.Add(new SoundEntry(3000, 100));
						break;
					case SoundSample.Custom:
						// A null or empty list, for example after deserialization, falls back to
						// one 1850 Hz, 100 ms beep.
						if(sounds != null && sounds.Count > 0)
							{
							entries.AddRange(sounds);
							}
						else
							{
							entries.Add(new SoundEntry(1850, 100));
							}
						break;
					// Covers numbers cast to SoundSample outside the named values.
					default:
						entries.Add(new SoundEntry(1850, 100));
						break;
					}
				return entries;
				}
			}
		#endregion properties

			/// <summary>
			/// Copies type, name and description but not the sound entries. The field is set
			/// directly, so SoundTypeChanged is not raised.
			/// </summary>
			public void Copy(SoundAction soundAction)
			{
         if (soundAction == null)
            {
            throw new ArgumentNullException("soundAction");
            }
         
			soundSample = soundAction.SoundType;
         Name = soundAction.Name;
         Description = soundAction.Description;
			}

		#region ICloneable Members
		public object Clone()
			{
			// The clone shares the same sounds collection as the original, so changing an entry
			// shows in both. The empty description is overwritten just below.
			var soundAction = new SoundAction("", sounds);
			soundAction.soundSample = soundSample;
			soundAction.Name = Name;
			soundAction.Description = Description;
			return soundAction;
			}
		#endregion // ICloneable Members
		}
	}
