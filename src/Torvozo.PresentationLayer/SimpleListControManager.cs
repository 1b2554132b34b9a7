using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// Control Manager for Simple List
    /// </summary>
    public class SimpleListControManager : BaseControlManager, ISimpleListControManager
    {
        private ListItem[] _list;
        private bool _withNullObject;
        private IStringControlManager _stringValueManager;
        private bool _displayAsMandatory;

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public SimpleListControManager() : this(null, null, false, false, null, null, false, null, false)
        {
        }

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="text">Text</param>
        /// <param name="value">Value</param>
        /// <param name="allowUpdate">Allow user to update the value</param>
        /// <param name="useTouchScreenExtension">Use touch screen extension</param>
        /// <param name="sourceId">Source Id to use with source/value concept</param>
        /// <param name="list">List of object</param>
        /// <param name="withNullObject">include a null object in the list</param>
        /// <param name="stringValueManager">String value manager</param>
        /// <param name="displayAsMandatory">Indicates that the list must be manatory.</param>
        public SimpleListControManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, ListItem[] list, bool withNullObject, IStringControlManager stringValueManager, bool displayAsMandatory) : base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
        {
            // Each setter raises its own change event, in the order List, WithNullObject,
            // StringValueManager, DisplayAsMandatory.
            List = list;
            WithNullObject = withNullObject;
            StringValueManager = stringValueManager;
            DisplayAsMandatory = displayAsMandatory;
        }

        /// <summary>
        /// List of object
        /// </summary>
        public virtual ListItem[] List
        {
            get
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return this._list;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Arrays are compared by reference, so changing items in place raises no event; a
                // new array must be assigned.
                if (List != value)
                {
                    this._list = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("List"));
                }
            }
        }

        /// <summary>
        /// Indicates that a empty item must be contained on the list
        /// </summary>
        public virtual bool WithNullObject
        {
            get
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return this._withNullObject;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                if (WithNullObject != value)
                {
                    this._withNullObject = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("WithNullObject"));
                }
            }
        }

        /// <summary>
        /// Value manager for not identifiable value treatments
        /// </summary>
        public virtual IStringControlManager StringValueManager
        {
            get
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return this._stringValueManager;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Reference comparison, so an equal but distinct manager still counts as a change
                // and raises the event.
                if (!object.ReferenceEquals(StringValueManager, value))
                {
                    this._stringValueManager = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StringValueManager"));
                }
            }
        }

        /// <summary>
        /// Indicates that the list must be manatory.
        /// </summary>
        public virtual bool DisplayAsMandatory
        {
            get
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return this._displayAsMandatory;
            }
            set
            {
                if (this.Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                if (DisplayAsMandatory != value)
                {
                    this._displayAsMandatory = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DisplayAsMandatory"));
                }
            }
        }

        /// <summary>
        /// Every public accessor checks this flag, so any read or write after Dispose throws
        /// ObjectDisposedException.
        /// </summary>
        private bool Disposed
        {
            get;
            set;
        }
        /// <summary>
        /// Release object
        /// </summary>
        /// <param name="disposing">Disposing</param>
        protected override void Dispose(bool disposing)
        {
            // The flag is set once and the base dispose still runs on every call.
            if (!Disposed)
            {
                Disposed = true;
            }
            base.Dispose(disposing);
        }
    }
}
