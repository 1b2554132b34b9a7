/*
 * Serializable base for device actions that carries a name, a description and a per-instance Guid.
 * Name and Description are read and written under a lock on the instance, and each setter raises
 * its change event while still holding that lock, so handlers run inside it. Event delegates are
 * not serialized, so a deserialized action starts with no subscribers.
 */
using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Base class for reader/writer action class.
    /// </summary>
    [Serializable]
    public abstract class DeviceAction
    {
        private string _name = string.Empty;
        [NonSerialized] private EventHandler nameChanged;

        public virtual string Name
        {
            get { lock (this) return _name; }
            set
            {
                lock (this)
                {
                    _name = value;
                    OnNameChanged(new EventArgs());
                }
            }
        }

        public event EventHandler NameChanged
        {
            add { lock (this) nameChanged += value; }
            remove { lock (this) nameChanged -= value; }
        }

        protected void OnNameChanged(EventArgs e)
        {
            // Raised without checking whether the value actually changed, so assigning the same
            // name again still notifies.
            if (nameChanged != null) nameChanged(this, e);
        }

        private string _description = string.Empty;
        [NonSerialized] private EventHandler descriptionChanged;

        public virtual string Description
        {
            get { lock (this) return _description; }
            set
            {
                lock (this)
                {
                    _description = value;
                    OnDescriptionChanged(new EventArgs());
                }
            }
        }

        public event EventHandler DescriptionChanged
        {
            add { lock (this) descriptionChanged += value; }
            remove { lock (this) descriptionChanged -= value; }
        }

        protected void OnDescriptionChanged(EventArgs e)
        {
            if (descriptionChanged != null) descriptionChanged(this, e);
        }

        /// <summary>
        /// Created once per instance and, being a serialized field, kept across serialization; it
        /// has no link to Name.
        /// </summary>
        private readonly Guid guid = Guid.NewGuid();

        /// <summary>
        /// This methods returns a Guid object.
        /// </summary>
        public virtual Guid GetId()
        {
            return this.guid;
        }

        protected DeviceAction()
        {
        }

        /// <summary>
        /// The single name also becomes the description.
        /// </summary>
        protected DeviceAction(string name)
        {
            _name = name;
            _description = name;
        }

        protected DeviceAction(string name, string description)
        {
            _name = name;
            _description = description;
        }
    }
}
