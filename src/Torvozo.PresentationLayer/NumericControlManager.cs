namespace Torvozo.PresentationLayer
{
    using System;
    using System.ComponentModel;

    /// <summary>
    /// Control manager for the numeric control.
    /// </summary>
    public class NumericControlManager : BaseControlManager, INumericControlManager
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NumericControlManager"/> class.
        /// </summary>
        public NumericControlManager() : this(null, null, false, false, null, decimal.MinValue, decimal.MaxValue, false, false) {}

        /// <summary>
        /// The lowest value a user could choose.
        /// </summary>
        private decimal _minValue = decimal.MinValue;

        /// <summary>
        /// The highest value a user could choose.
        /// </summary>
        private decimal _maxValue = decimal.MaxValue;

        /// <summary>
        /// Initializes a new instance of the <see cref="NumericControlManager"/> class.
        /// </summary>
        /// <param name="text">The text.</param>
        /// <param name="value">The value.</param>
        /// <param name="allowUpdate">if set to <c>true</c> [allow update].</param>
        /// <param name="useTouchScreenExtension">if set to <c>true</c> [use touch screen extension].</param>
        /// <param name="sourceId">The source id.</param>
        /// <param name="minValue">The minimum allowed value.</param>
        /// <param name="maxValue">The maximum allowed value.</param>
        /// <param name="isMandatory">The value which will gets validated must have an value.</param>
        /// <param name="decimalAllowed">if set to <c>true</c> [decimal allowed]; otherwise <c>false</c>.</param>
        public NumericControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId, decimal minValue, decimal maxValue, bool isMandatory, bool decimalAllowed)
            : base(text, value, allowUpdate, useTouchScreenExtension, sourceId)
        {
            // The setters raise PropertyChanged here, during construction. A control can only
            // attach later, so these events reach no control.
            this.MinValue = minValue;
            this.MaxValue = maxValue;
            this.IsMandatory = isMandatory;
            this.DecimalAllowed = decimalAllowed;
        }

        /// <summary>
        /// Gets a value indicating whether [decimal allowed].
        /// </summary>
        /// <value><c>true</c> if [decimal allowed]; otherwise, <c>false</c>.</value>
        public virtual bool DecimalAllowed
        {
            get
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _decimalAllowed;
            }

            // Only the class and its subclasses can change this rule. Observers learn of changes
            // through PropertyChanged.
            protected set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                // The event is raised only on a real change. Setting the same value again does not
                // fire it.
                if (DecimalAllowed != value)
                {
                    _decimalAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DecimalAllowed"));
                }
            }
        }

        /// <summary>
        /// Gets or sets the minimum allowed value.
        /// </summary>
        /// <value>The minimum allowed value.</value>
        public virtual decimal MinValue
        {
            get
            {
                // Every member throws ObjectDisposedException after Dispose, including getters
                // read by the control.
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _minValue;
            }

            protected set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                // No ordering between MinValue and MaxValue is enforced. The control copes with
                // reversed limits by swapping them.
                if (MinValue != value)
                {
                    _minValue = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinValue"));
                }
            }
        }

        /// <summary>
        /// Gets or sets the maximum allowed value.
        /// </summary>
        /// <value>The maximum allowed value.</value>
        public virtual decimal MaxValue
        {
            get
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _maxValue;
            }

            protected set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                if (MaxValue != value)
                {
                    _maxValue = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxValue"));
                }
            }
        }

        /// <summary>
        /// True if the value will get validated that a value has to get selected. False otherwise.
        /// </summary>
        /// <value><c>true</c> if this instance is mandatory; otherwise, <c>false</c>.</value>
        public virtual bool IsMandatory
        {
            get
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _isMandatory;
            }

            protected set
            {
                // The control shows or hides the unknown checkbox on this event, and reruns its
                // layout.
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                if (IsMandatory != value)
                {
                    _isMandatory = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("IsMandatory"));
                }
            }
        }

        /// <summary>
        /// if set to <c>true</c> [decimal allowed].
        /// </summary>
        private bool _decimalAllowed;

        /// <summary>
        /// The value which will gets validated must have an value.
        /// </summary>
        private bool _isMandatory;

        /// <summary>
        /// Gets or sets a value indicating whether this instance is disposed.
        /// </summary>
        /// <value><c>true</c> if disposed; otherwise, <c>false</c>.</value>
        private bool Disposed { get; set; }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="System.Object"/> and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // The flag is set before the base Dispose runs. From then on any access to the
            // properties throws, including access from handlers fired during disposal.
            if (!Disposed)
            {
                Disposed = true;
            }

            base.Dispose(disposing);
        }
   }
}
