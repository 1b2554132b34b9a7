/*
 * Holds a named value, a modified flag and a touch-screen flag for a data control. It raises
 * PropertyChanged with the property's name only when a settable property actually changes.
 * Constructors chain down to the four-argument one, filling in an empty name, a null value and
 * false flags. After Dispose, the property accessors and OnPropertyChanged throw
 * ObjectDisposedException.
 */
using System;
using System.Reflection;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// DataControlManager
	/// generic Manager
	/// </summary>
	public class DataControlManager : IDataControlManager
	{
        #region fields

        private string _name;
        private object _value;
        private bool _modified;
        private bool _useTouchScreenExtension;

        #endregion fields

        #region constructor

        public DataControlManager()
            : this(string.Empty)
        {
        }

        public DataControlManager(string name)
            : this(name, null)
        {
        }

        public DataControlManager(string name, object value)
            : this(name, value, false, false)
        {
        }

        /// <summary>
        /// Value and Modified go through their setters, but no handler can be attached yet, so no
        /// event is raised. UseTouchScreenExtension has no setter and is fixed here.
        /// </summary>
        public DataControlManager(string name, object value, bool modified, bool useTouchScreenExtension)
        {
            _name = name;
            this.Value = value;
            this.Modified = modified;
            _useTouchScreenExtension = useTouchScreenExtension;
            
        }
        #endregion constructor

        #region properties

        public virtual string Name
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _name;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Assigning an equal string raises nothing, since string inequality compares
                // content.
                if (this.Name != value)
                {
                    _name = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Name"));
                }
            }
        }

        public virtual object Value
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _value;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // This is a value comparison. Two separately boxed DateTime values with the same
                // date count as equal, so assigning an equal date does not raise Value.
                if (!object.Equals(this.Value, value))
                {
                    _value = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Value"));
                }
            }
        }

        public virtual bool Modified
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _modified;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Only a real change of the flag is announced; setting Modified to true twice
                // raises one notification.
                if (this.Modified != value)
                {
                    _modified = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Modified"));
                }
            }
        }

        /// <summary>
        /// Read-only: chosen at construction and never changed, so it is never announced.
        /// </summary>
        public virtual bool UseTouchScreenExtension
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _useTouchScreenExtension;
            }
        }

        #endregion properties

        #region events

        public virtual event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raises PropertyChanged synchronously on the calling thread. With no subscribers, nothing
        /// happens.
        /// </summary>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        /// <summary>
        /// Derives the property name from an accessor method by dropping its first four characters;
        /// for example, set_Value gives Value. A null method raises nothing.
        /// </summary>
        protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            if (propertyMethodBase == null)
            {
                return;
            }
            string propertyName = propertyMethodBase.Name.Substring(4);
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        #endregion events

        #region IDisposable Membres

        /// <summary>
        /// Private, so a subclass cannot read it and must keep its own flag.
        /// </summary>
        private bool Disposed { get; set; }

        /// <summary>
        /// Marks the object disposed without releasing any resources. GC.SuppressFinalize follows
        /// the standard dispose pattern.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only flips the flag; further calls have no effect.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!Disposed)
            { 
                Disposed = true;
            }
        }

        #endregion
    }
}
