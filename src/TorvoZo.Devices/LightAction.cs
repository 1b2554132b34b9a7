/*
 * Describes a light setting, made of two colors plus a mode, as a serializable DeviceAction that
 * notifies listeners when a value changes. Every property get and set, and every event
 * subscription, locks the instance. A setter stores the value and raises its matching event while
 * still holding the lock, even when the value has not changed. Copy and Clone transfer the colors,
 * mode, name and description by writing the fields directly, so no change events fire and no
 * handlers are carried over.
 */
using System;

namespace TorvoZo.Devices
{
    [Serializable]
    public class LightAction : DeviceAction, ICloneable
    {

        /// <summary>
        /// Handlers are added and removed under the same lock the setters hold, so a subscription
        /// cannot interleave with an event raised from a setter.
        /// </summary>
        public event EventHandler Light1Changed
        {
            add { lock (this) light1Changed += value; }
            remove { lock (this) light1Changed -= value; }
        }

        public event EventHandler Light2Changed
        {
            add { lock (this) light2Changed += value; }
            remove { lock (this) light2Changed -= value; }
        }

        public event EventHandler ModeChanged
        {
            add { lock (this) modeChanged += value; }
            remove { lock (this) modeChanged -= value; }
        }


        public LightAction(string description) : base(description) { }

        public LightAction(string name, string description)
            : base(name, description) { }


        /// <summary>
        /// Light2 is set to None explicitly; the constructors taking only names leave all three
        /// fields at their enum defaults.
        /// </summary>
        public LightAction(string description, LightMode mode, LightColor light1) :
            base(description)
			{
				this.mode = mode;
				this.light1 = light1;
				this.light2 = LightColor.None;
			}

        public LightAction(string description, LightMode mode, LightColor light1, LightColor light2) :
            base(description)
			{
				this.mode = mode;
				this.light1 = light1;
				this.light2 = light2;
			}


        public LightColor Light1
        {
            get { lock (this) return light1; }
            set
            {
                lock (this)
                {
                    light1 = value;
                    // Raised inside the lock, so handlers run while other threads are kept out of
                    // every locked member of this instance.
                    OnLight1Changed(new EventArgs());
                }
            }
        }

        public LightColor Light2
        {
            get { lock (this) return light2; }
            set
            {
                lock (this)
                {
                    light2 = value;
                    OnLight2Changed(new EventArgs());
                }
            }
        }


        public LightMode Mode
        {
            get { lock (this) return mode; }
            set
            {
                lock (this)
                {
                    mode = value;
                    OnModeChanged(new EventArgs());
                }
            }
        }
        

        /// <summary>
        /// Raises only when a handler is subscribed; after deserialization the handler fields are
        /// null because they are not serialized.
        /// </summary>
        protected void OnLight1Changed(EventArgs e)
        {
            if (light1Changed != null)
                light1Changed(this, e);
        }

        protected void OnLight2Changed(EventArgs e)
        {
            if (light2Changed != null)
                light2Changed(this, e);
        }

        protected void OnModeChanged(EventArgs e)
        {
            if (modeChanged != null)
                modeChanged(this, e);
        }


        /// <summary>
        /// Reads the source through its locking getters but writes this instance's fields directly,
        /// so none of this instance's change events fire.
        /// </summary>
        public void Copy(LightAction lightAction)
        {
            if (lightAction == null)
            {
                throw new ArgumentNullException("lightAction");
            }

            light1 = lightAction.Light1;
            light2 = lightAction.Light2;
            mode = lightAction.Mode;

            Name = lightAction.Name;
            Description = lightAction.Description;
        }


        public object Clone()
        {
            // Starts with an empty name and description, which are then overwritten; the new
            // instance has no subscribers.
            LightAction lightAction = new LightAction("", "");

            lightAction.light1 = this.light1;
            lightAction.light2 = this.light2;
            lightAction.mode = this.mode;
            lightAction.Name = this.Name;
            lightAction.Description = this.Description;

            return lightAction;
        }

        /// <summary>
        /// Excluded from serialization so subscribers are not serialized along with the action.
        /// </summary>
        [NonSerialized] private EventHandler light1Changed;
        [NonSerialized] private EventHandler light2Changed;
        [NonSerialized] private EventHandler modeChanged;

        private LightColor light1;
        private LightColor light2;
        private LightMode mode;
    }
}
