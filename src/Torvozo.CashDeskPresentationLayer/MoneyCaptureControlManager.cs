using System;
using System.ComponentModel;
using System.Reflection;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    #region public class MoneyCaptureControlManager : IMoneyCaptureControlManager

    /// <summary>
    /// Holds the state of one money row. Each setter raises PropertyChanged only when the value
    /// actually differs. After Dispose every member throws ObjectDisposedException.
    /// </summary>
    public class MoneyCaptureControlManager : IMoneyCaptureControlManager
    {
        #region public constructors

        /// <summary>
        /// Initializes a new instance of the MoneyCaptureControlManager class
        /// </summary>
        public MoneyCaptureControlManager(MoneyCaptureTypeEnum moneyCaptureType)
            : this(string.Empty, string.Empty, string.Empty, decimal.Zero, decimal.Zero, moneyCaptureType, false, false)
        { }

        /// <summary>
        /// Initializes a new instance of the MoneyCaptureControlManager class
        /// </summary>
        public MoneyCaptureControlManager(string header1, string header2)
            : this(header1, header2, string.Empty, decimal.Zero, decimal.Zero, MoneyCaptureTypeEnum.Header, false, false)
        { }

        /// <summary>
        /// Initializes a new instance of the MoneyCaptureControlManager class
        /// </summary>
        public MoneyCaptureControlManager(string name, decimal value1, decimal value2)
            : this(string.Empty, string.Empty, name, value1, value2, MoneyCaptureTypeEnum.Capture, false, false)
        { }

        /// <summary>
        /// Always overwritten by the constructor; every public constructor passes a capture type.
        /// </summary>
        private MoneyCaptureTypeEnum _moneyCaptureType = MoneyCaptureTypeEnum.Capture;
        /// <summary>
        /// Initializes a new instance of the MoneyCaptureControlManager class
        /// </summary>
        public MoneyCaptureControlManager(string header1, string header2, string name, decimal value1, decimal value2, MoneyCaptureTypeEnum moneyCaptureType, bool modified, bool useTouchScreenExtension)
        {
            // Headers and name are written to their fields without an event. Value1, Value2 and
            // Modified go through the virtual setters, so an override runs here before any derived
            // constructor body.
            _moneyCaptureType = moneyCaptureType;
            _header1 = header1;
            _header2 = header2;
            _name = name;
            Value1 = value1;
            Value2 = value2;
            Modified = modified;
            _useTouchScreenExtension = useTouchScreenExtension;
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets the capture type to be displayed
        /// </summary>
        public virtual MoneyCaptureTypeEnum MoneyCaptureType
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _moneyCaptureType;
            }
        }

        private string _header1;
        /// <summary>
        /// Gets or sets the first header to be displayed
        /// </summary>
        public virtual string Header1
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _header1;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                // The getter is used for the comparison, so reading after Dispose already throws
                // here. Strings compare by value.
                if (Header1 != value)
                {
                    _header1 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Header1"));
                }
            }
        }

        private string _header2;
        /// <summary>
        /// Gets or sets the second header to be displayed
        /// </summary>
        public virtual string Header2
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _header2;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                if (Header2 != value)
                {
                    _header2 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Header2"));
                }
            }
        }

        private string _name;
        /// <summary>
        /// Gets the name of the field
        /// </summary>
        public virtual string Name
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _name;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                if (Name != value)
                {
                    _name = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Name"));
                }
            }
        }

        private decimal _value1;
        /// <summary>
        /// Gets the Value1 of the field
        /// </summary>
        public virtual decimal Value1
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _value1;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                // Decimal equality ignores scale, so setting 1.00m over 1.0m raises no event.
                if (Value1 != value)
                {
                    _value1 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Value1"));
                }
            }
        }

        private decimal _value2;
        /// <summary>
        /// Gets the Value2 of the field
        /// </summary>
        public virtual decimal Value2
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _value2;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                if (Value2 != value)
                {
                    _value2 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Value2"));
                }
            }
        }

        private bool _modified;
        /// <summary>
        /// Gets the flag of the data modified
        /// </summary>
        public virtual bool Modified
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _modified;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                // Setting the same flag again raises nothing, so listeners see only real
                // transitions.
                if (Modified != value)
                {
                    _modified = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Modified"));
                }
            }
        }

        private bool _useTouchScreenExtension;
        /// <summary>
        /// Gets the flag whether the touch extension should be used or not
        /// </summary>
        public virtual bool UseTouchScreenExtension
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _useTouchScreenExtension;
            }
            // Only derived classes can change this; the row control reacts to the change by
            // attaching or removing the numeric pad.
            protected set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                if (UseTouchScreenExtension != value)
                {
                    _useTouchScreenExtension = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("UseTouchScreenExtension"));
                }
            }
        }

        #endregion

        #region Event definition

        /// <summary>
        /// Occurs when the value of this instance or sub-item states changes
        /// </summary>
        public event ValueChangedEventHandler ValueChanged;

        /// <summary>
        /// Raises the ValueChanged event
        /// </summary>
        /// <param name="e">The arguments of the event</param>
        protected virtual void OnValueChanged(ValueChangedEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            if (ValueChanged != null) ValueChanged(this, e);
        }

        /// <summary>
        /// Occurs when the value of this instance changes
        /// </summary>
        public virtual event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Informs what the property has been changed or if AllProperties is changed 
        /// </summary>
        /// <param name="e">The arguments of the changed property or AllProperties</param>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            // Handlers run synchronously. An exception in one reaches the setter after the field
            // has already been updated.
            if (PropertyChanged != null) PropertyChanged(this, e);
        }

        /// <summary>
        /// Informs what the property has been changed or if AllProperties is changed 
        /// </summary>
        /// <param name="propertyMethodBase">The method base of the changed property or AllProperties</param>
        protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
        {
            // Derives the event name by dropping the first four characters of the accessor name,
            // so "set_Value1" yields "Value1". A name shorter than four characters makes Substring
            // throw ArgumentOutOfRangeException.
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            // A null method base raises no event.
            if (propertyMethodBase == null) return;

            // get the property name
            string propertyName = propertyMethodBase.Name.Substring(4);
            this.OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        #endregion

        #region Dispose pattern

        /// <summary>
        /// Set only by Dispose and never cleared, so disposal is final.
        /// </summary>
        private bool Disposed
        {
            get;
            set;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only marks the instance as disposed; calling it again does nothing.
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
    #endregion
}
