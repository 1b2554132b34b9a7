/*
 * Serves as the state behind an additional-products control: the bound list of AdditionalProduct
 * rows, the selected row, six label/value text pieces for amounts, an ActionPad, and flags for
 * touch-screen use, first-quantity display and enabled actions. Settable properties raise
 * PropertyChanged only when their value changes, so a bound control can refresh. Every property,
 * action method and event raiser first reads the private Disposed flag and throws
 * ObjectDisposedException once Dispose has run, so Dispose must be the last call made on an
 * instance. The action methods and raisers are virtual, so a subclass can add behavior.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Resources.CashDeskServices;

using TorvoZo.Windows.Forms;

using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public class AdditionalProductsControlManager : IAdditionalProductsControlManager, INotifyPropertyChanged, IDisposable
    {
        #region Fields
        private bool _useTouchScreenExtension;
        private BindingList<AdditionalProduct> _additionalProducts;
        private AdditionalProduct _selectedAdditionalProduct;
        /// <summary>
        /// The six amount texts start as separate CustomText instances with empty text, so the
        /// string constructor can write their Text directly.
        /// </summary>
        private  CustomText _labelAmountWithout = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        private CustomText _valueAmountWithout = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        private CustomText _labelAdditionalProductsAmount = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        private CustomText _valueAdditionalProductsAmount = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        private CustomText _labelAmountWith = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        private CustomText _valueAmountWith = new CustomText(PresentationLayerHelper.cFont_Family10Bold, string.Empty, Control.DefaultForeColor);
        /// <summary>
        /// Set only by the constructors; the property has no setter.
        /// </summary>
        private ActionPad _additionalProductsPad;
        /// <summary>
        /// Defaults to true. The other flags start at their type defaults: false, and the enum's
        /// zero value for the enabled actions.
        /// </summary>
        private bool _displayFirstQuantity = true;
        private EnabledActions4AdditionalProductsControlEnum _enabledActions;
        #endregion

        #region Construction
        /// <summary>
        /// Chains with no touch support, no list, no selection, empty texts and no pad. These
        /// values equal the field defaults, so the setters raise no PropertyChanged.
        /// </summary>
        public AdditionalProductsControlManager()
            : this(false, null, null, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, null)
        { }

        /// <summary>
        /// The flag, list and selection go through their setters, which run the disposed and change
        /// checks. The amount strings are written into the default CustomText objects, so their
        /// font and color are kept.
        /// </summary>
        public AdditionalProductsControlManager(bool useTouchScreenExtension,
                                            BindingList<AdditionalProduct> additionalProducts,
                                            AdditionalProduct selectedAdditionalProduct,
                                            string labelAdditionalProductAmount, string valueAdditionalProductAmount,
                                            string labelAmountWithout, string valueAmountWithout,
                                            string labelAmountWith, string valueAmountWith,
                                            ActionPad additionalProductsPad)
        {
            UseTouchScreenExtension = useTouchScreenExtension;
            AdditionalProducts = additionalProducts;
            SelectedAdditionalProduct = selectedAdditionalProduct;
            _labelAdditionalProductsAmount.Text = labelAdditionalProductAmount;
            _valueAdditionalProductsAmount.Text = valueAdditionalProductAmount;
            _labelAmountWithout.Text = labelAmountWithout;
            _valueAmountWithout.Text = valueAmountWithout;
            _labelAmountWith.Text = labelAmountWith;
            _valueAmountWith.Text = valueAmountWith;
            _additionalProductsPad = additionalProductsPad;
        }

        /// <summary>
        /// Stores the caller's CustomText objects by reference, so later Text edits by either side
        /// show through. Passing null leaves that amount property returning null.
        /// </summary>
        public AdditionalProductsControlManager(bool useTouchScreenExtension,
                                            BindingList<AdditionalProduct> additionalProducts,
                                            AdditionalProduct selectedAdditionalProduct,
                                            CustomText labelAdditionalProductsAmount, CustomText valueAdditionalProductsAmount,
                                            CustomText labelAmountWithout, CustomText valueAmountWithout,
                                            CustomText labelAmountWith, CustomText valueAmountWith,
                                            ActionPad additionalProductsPad)
        {
            UseTouchScreenExtension = useTouchScreenExtension;
            AdditionalProducts = additionalProducts;
            SelectedAdditionalProduct = selectedAdditionalProduct;
            _labelAdditionalProductsAmount = labelAdditionalProductsAmount;
            _valueAdditionalProductsAmount = valueAdditionalProductsAmount;
            _labelAmountWithout = labelAmountWithout;
            _valueAmountWithout = valueAmountWithout;
            _labelAmountWith = labelAmountWith;
            _valueAmountWith = valueAmountWith;
            _additionalProductsPad = additionalProductsPad;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets a value indicating whether this control can deal with touch screen
        /// </summary>
        /// <value><c>true</c> if [use touch screen extension]; otherwise, <c>false</c>.</value>
        public virtual bool UseTouchScreenExtension
        {
            get
            {
                // The exception carries the runtime type's name, so a subclass instance reports
                // its own class name.
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _useTouchScreenExtension;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // The comparison reads through the getter, so the disposed check runs a second
                // time. The event fires only on a real change.
                if (UseTouchScreenExtension != value)
                {
                    _useTouchScreenExtension = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("UseTouchScreenExtension"));
                }
            }
        }

        /// <summary>
        /// Gets or sets the 'AdditionalProducts'
        /// </summary>
        public virtual BindingList<AdditionalProduct> AdditionalProducts
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _additionalProducts;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // The list is compared by reference, so assigning a new BindingList with the same
                // rows still raises PropertyChanged. Adding or removing rows in the current list
                // raises nothing here; that surfaces through the BindingList's own ListChanged
                // event.
                if (AdditionalProducts != value)
                {
                    _additionalProducts = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("AdditionalProducts"));
                }
            }
        }

        /// <summary>
        /// Gets or sets the 'SelectedAdditionalProduct'
        /// </summary>
        public virtual AdditionalProduct SelectedAdditionalProduct
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedAdditionalProduct;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Compared by reference, since AdditionalProduct defines no equality operator;
                // reselecting the same row object raises nothing.
                if (SelectedAdditionalProduct != value)
                {
                    _selectedAdditionalProduct = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("SelectedAdditionalProduct"));
                }
            }
        }

        /// <summary>
        /// Gets the 'LabelAmountWithout'
        /// </summary>
        public virtual CustomText LabelAmountWithout
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _labelAmountWithout;
            }
        }

        /// <summary>
        /// Gets the 'ValueAmountWithout'
        /// </summary>
        public virtual CustomText ValueAmountWithout
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _valueAmountWithout;
            }
        }

        /// <summary>
        /// Gets the 'LabelAdditionalProductsAmount'
        /// </summary>
        public virtual CustomText LabelAdditionalProductsAmount
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _labelAdditionalProductsAmount;
            }
        }

        /// <summary>
        /// Gets the 'ValueAdditionalProductsAmount'
        /// </summary>
        public virtual CustomText ValueAdditionalProductsAmount
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _valueAdditionalProductsAmount;
            }
        }

        /// <summary>
        /// Gets the 'LabelAmountWith'
        /// </summary>
        public virtual CustomText LabelAmountWith
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _labelAmountWith;
            }
        }

        /// <summary>
        /// Gets the 'ValueAmountWith'
        /// </summary>
        public virtual CustomText ValueAmountWith
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _valueAmountWith;
            }
        }

        /// <summary>
        /// Read-only and fixed by the constructor; it is null after the parameterless constructor.
        /// </summary>
        public virtual ActionPad AdditionalProductsPad
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _additionalProductsPad;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [display first quantity].
        /// </summary>
        /// <value><c>true</c> if [display first quantity]; otherwise, <c>false</c>.</value>
        public virtual bool DisplayFirstQuantity
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _displayFirstQuantity;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                if (DisplayFirstQuantity != value)
                {
                    _displayFirstQuantity = value;

                    OnPropertyChanged(new PropertyChangedEventArgs("DisplayFirstQuantity"));
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating the 'EnabledActions'
        /// </summary>
        public virtual EnabledActions4AdditionalProductsControlEnum EnabledActions
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _enabledActions;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                if (EnabledActions != value)
                {
                    _enabledActions = value;

                    // Passes the running accessor's MethodBase instead of a literal name. Inside
                    // this setter GetCurrentMethod returns set_EnabledActions, and the overload
                    // below drops the first four characters, which leaves EnabledActions.
                    OnPropertyChanged(System.Reflection.MethodBase.GetCurrentMethod());
                }
            }
        }
        #endregion
        #region Public Events

        /// <summary>
        /// Raised only through OnValueChanged, with this manager as the sender.
        /// </summary>
        public event ValueChangedEventHandler ValueChanged;

        protected virtual void OnValueChanged(ValueChangedEventArgs e)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            ValueChangedEventHandler handler = ValueChanged;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        public event SecondaryWindowEventHandler SecondaryWindowRequired;

        /// <summary>
        /// Public, unlike the other raisers, so code outside the class hierarchy can ask
        /// subscribers to open a secondary window.
        /// </summary>
        public virtual void OnSecondaryWindowRequired(SecondaryWindowEventArgs e)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            SecondaryWindowEventHandler handler = SecondaryWindowRequired;
            if (handler != null)
            {
                handler(this, e);
            }
        }
        #endregion
        #region Public Methods

        /// <summary>
        /// Process check of given additional product
        /// </summary>
        /// <param name="additionalProductId"></param>
        public virtual void CheckAdditionalProduct(string additionalProductId)
        {
            // Apart from this disposed check the method does nothing in this class; a subclass
            // overrides it to act on the identifier.
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        /// <summary>
        /// Process edit of given additional product
        /// </summary>
        /// <param name="additionalProductId"></param>
        public virtual void EditAdditionalProduct(string additionalProductId)
        {
            // Only the disposed check runs here; editing behavior comes from an override.
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        /// <summary>
        /// Process keypress for the control
        /// </summary>
        /// <param name="e"></param>
        public virtual void ProcessKeyPress(KeyPressEventArgs e)
        {
            // Only the disposed check runs here; key handling comes from an override.
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }
        #endregion

        #region Public Events

        /// <summary>
        /// Declared virtual, so a subclass can override how handlers are added and removed.
        /// </summary>
        public virtual event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Throws once the object is disposed, so no notification reaches subscribers after
        /// Dispose. The setters already check before calling it.
        /// </summary>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        protected virtual void OnPropertyChanged(System.Reflection.MethodBase propertyMethodBase)
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
            // A null MethodBase is ignored and nothing is raised.
            if (propertyMethodBase == null)
            {
                return;
            }
            // Expects an accessor name with a four-character prefix such as set_ or get_. A name
            // shorter than four characters makes Substring throw ArgumentOutOfRangeException.
            string propertyName = propertyMethodBase.Name.Substring(4);
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }
        /// <summary>
        /// Starts false and is set to true only by Dispose(bool); every guard in the class reads
        /// it.
        /// </summary>
        private bool Disposed
        {
            get;
            set;
        }
        /// <summary>
        /// Runs the dispose logic, then tells the runtime not to finalize this instance. Calling it
        /// again is harmless, because Dispose(bool) checks the flag.
        /// </summary>
        public void Dispose()
        {
              Dispose(true);
              GC.SuppressFinalize(this);
        }
        /// <summary>
        /// Marks the instance disposed whatever the value of disposing, and releases nothing
        /// itself. A subclass that owns resources overrides this method and calls the base.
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
