using System;
using System.ComponentModel;

#pragma warning disable 1591

namespace Torvozo.PresentationLayer
{
    #region public class NumericDataControlManager : DataControlManager, INumericDataControlManager
    /// <summary>
    /// Manages the data of a numeric data control.
    /// </summary>
    public class NumericDataControlManager : DataControlManager, INumericDataControlManager
    {
        #region private fields
        //fields (members need by object)
        private bool _decimalAllowed;
        private bool _percentageAllowed;
        /// <summary>
        /// Min and max are stored as given, not checked against each other. ControlNumericData
        /// clamps only when MinValue &lt;= MaxValue.
        /// </summary>
        private decimal _minValue;
        private decimal _maxValue;
        private string _formatedValue;
        #endregion

        #region public directives
        /// <summary>
        /// Initializes a new instance of the <see cref="NumericDataControlManager"/> class.
        /// </summary>
        public NumericDataControlManager()
            : this(string.Empty)
        {
        }//NumericDataControlManager()

        /// <summary>
        /// Initializes a new instance of the <see cref="NumericDataControlManager"/> class.
        /// </summary>
        /// <param name="name">Name of the field.</param>
        public NumericDataControlManager(string name)
            : this(name, null)
        {
        }//NumericDataControlManager(string)

        /// <summary>
        /// Initializes a new instance of the <see cref="NumericDataControlManager"/> class.
        /// </summary>
        /// <param name="name">Name of the field.</param>
        /// <param name="value">Value to be set.</param>
        public NumericDataControlManager(string name, object value)
            : this(name, value, false, false, false, false,
            new decimal(-1, -1, -1, true, (byte)0), new decimal(-1, -1, -1, false, (byte)0))
        {
        }//NumericDataControlManager(string, object)

        /// <summary>
        /// Initializes a new instance of the <see cref="NumericDataControlManager"/> class.
        /// </summary>
        /// <param name="name">Name of the field.</param>
        /// <param name="value">Value to be set.</param>
        /// <param name="modified">Signalizes changes.</param>
        /// <param name="useTouchScreenExtension">if set to <c>true</c> [use touch screen extension].</param>
        /// <param name="decimalAllowed">if set to <c>true</c> [decimal allowed].</param>
        /// <param name="percentageAllowed">if set to <c>true</c> [percentage allowed].</param>
        /// <param name="minValue">Minimum value.</param>
        /// <param name="maxValue">Maximum value.</param>
        public NumericDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension,
         bool decimalAllowed, bool percentageAllowed, decimal minValue, decimal maxValue)
            : this(name, value, modified, useTouchScreenExtension, decimalAllowed, percentageAllowed,
            minValue, maxValue, null)
        {
        }//NumericDataControlManager(string, object, bool, bool, bool, bool, decimal, decimal)

        /// <summary>
        /// Initializes a new instance of the <see cref="NumericDataControlManager"/> class.
        /// </summary>
        /// <param name="name">Name of the field.</param>
        /// <param name="value">Value to be set.</param>
        /// <param name="modified">Signalizes changes.</param>
        /// <param name="useTouchScreenExtension">if set to <c>true</c> [use touch screen extension].</param>
        /// <param name="decimalAllowed">if set to <c>true</c> [decimal allowed].</param>
        /// <param name="percentageAllowed">if set to <c>true</c> [percentage allowed].</param>
        /// <param name="minValue">Minimum value.</param>
        /// <param name="maxValue">Maximum value.</param>
        /// <param name="formatedValue">The formated value.</param>
        public NumericDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension,
         bool decimalAllowed, bool percentageAllowed, decimal minValue, decimal maxValue, string formatedValue)
            : base(name, value, modified, useTouchScreenExtension)
        {
            //Signalization.
            _decimalAllowed = decimalAllowed;
            // These settings have no setters and raise no PropertyChanged, so they are fixed for
            // the life of the instance.
            _percentageAllowed = percentageAllowed;
            _minValue = minValue;
            _maxValue = maxValue;
            // Goes through the setter. A null text equals the field's default and raises nothing,
            // while any other text raises PropertyChanged during construction.
            FormatedValue = formatedValue;
        }//NumericDataControlManager(string, object, bool, bool, bool, bool, decimal, decimal, string)
        #endregion //public directives

        //properties

        #region public bool DecimalAllowed
        /// <summary>
        /// Determine if the control accepts decimal or not (Default=false).
        /// </summary>
        /// <value><c>true</c> if [decimal allowed]; otherwise, <c>false</c>.</value>
        public virtual bool DecimalAllowed
        {
            get
            {
                // Every getter here throws ObjectDisposedException after Dispose. A
                // ControlNumericData must be detached before its manager is disposed, since its
                // handler reads these values.
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _decimalAllowed;
            }
        }//DecimalAllowed
        #endregion //public bool DecimalAllowed

        #region public bool PercentageAllowed
        /// <summary>
        /// Gets a value indicating whether [percentage allowed].
        /// </summary>
        /// <value><c>true</c> if [percentage allowed]; otherwise, <c>false</c>.</value>
        public virtual bool PercentageAllowed
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _percentageAllowed;
            }
        }//PercentageAllowed
        #endregion

        #region public decimal MinValue
        /// <summary>
        /// Gets the minimum value.
        /// </summary>
        /// <value>The minimum value.</value>
        public virtual decimal MinValue
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minValue;
            }
        }//MinValue
        #endregion //public decimal MinValue

        #region public decimal MaxValue
        /// <summary>
        /// Gets the maximum value.
        /// </summary>
        /// <value>The maximum value.</value>
        public virtual decimal MaxValue
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxValue;
            }
        }//MaxValue        
        #endregion //public decimal MaxValue

        #region public string FormatedValue
        /// <summary>
        /// Gets the formated value.
        /// </summary>
        /// <value>The formated value.</value>
        public virtual string FormatedValue
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _formatedValue;
            }//get
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Only a real change is announced. ControlNumericData uses it to show or hide the
                // formatted value row.
                if (_formatedValue != value)
                {
                    _formatedValue = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FormatedValue"));
                }
            }//set
        }//FormatedValue        
        #endregion

        #region private bool Disposed
        /// <summary>
        /// Gets or sets a value indicating whether this instance is disposed.
        /// </summary>
        private bool Disposed
        {
            // This private flag is the one every getter and setter in this class checks, and only
            // this class's Dispose sets it.
            get;
            set;
        }//Disposed
        #endregion

        #region protected override void Dispose(bool disposing)
        /// <summary>
        /// Marks this instance as disposed.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposing again has no further effect.
            if (!Disposed)
            {
                Disposed = true;
                base.Dispose(disposing);
            }
        }//Dispose(bool)
        #endregion
    }//NumericDataControlManager
    #endregion //public class NumericDataControlManager : DataControlManager, INumericDataControlManager
}//namespace
