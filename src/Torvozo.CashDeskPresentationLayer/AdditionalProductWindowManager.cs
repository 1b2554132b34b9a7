/*
 * Holds the values and bounds edited in the additional-product window: a quantity, an
 * additional-product quantity and a unit price, each with a minimum and maximum, plus flags for
 * showing the quantity, allowing decimals in the price and which edits are enabled. The
 * constructor fixes everything; afterwards only the three current values and the enabled actions
 * can change, and each of those setters notifies only when the value really differs. Every
 * accessor throws ObjectDisposedException once the base reports Disposed. No range check happens
 * here; FormAdditionalProduct clamps the values against the bounds.
 */
using System;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;
using System.ComponentModel;

namespace Torvozo.CashDeskPresentationLayer
{
	public class AdditionalProductWindowManager :
		SecondaryWindowManager, IAdditionalProductWindowManager
	{
        #region Members

        /// <summary>
        /// Bounds are set only through the constructor and exposed read-only; they may arrive with
        /// min above max, in which case the form skips its clamping for that pair.
        /// </summary>
        private int _minQuantity;
        private int _maxQuantity;
        private int _quantity;
        private int _minAdditionalProductQuantity;
        private int _maxAdditionalProductQuantity;
        private int _additionalProductQuantity;
        private decimal _minUnitPrice;
        private decimal _maxUnitPrice;
        private decimal _unitPrice;
        private bool _unitPriceDecimalAllowed;
        private EnabledActions4AdditionalProductWindowEnum _enabledActions;
        
		#endregion

		/// <summary>
		/// Defaults for the parameterless form constructor: every bound and value is zero, quantity
		/// hidden, decimals off and no action enabled, so all three boxes come up disabled.
		/// </summary>
		public AdditionalProductWindowManager()
            : this(false, 0, 0, 0, 0, 0, 0, 0, 0, 0, false, EnabledActions4AdditionalProductWindowEnum.None)
		{
		}

        /// <summary>
        /// The true initializer is always overwritten by the constructor, so the shown state comes
        /// only from its displayQuantity argument.
        /// </summary>
        private bool _displayQuantity = true;
        
		public AdditionalProductWindowManager(
			bool displayQuantity,
			int minQuantity,
			int maxQuantity,
			int quantity,
			int minAdditionalProductQuantity,
			int maxAdditionalProductQuantity,
			int additionalProductQuantity,
			decimal minUnitPrice,
			decimal maxUnitPrice,
			decimal unitPrice,
			bool unitPriceDecimalAllowed,
			EnabledActions4AdditionalProductWindowEnum enabledActions)
            : base()
        {
			_displayQuantity = displayQuantity;
			_minQuantity = minQuantity;
			_maxQuantity = maxQuantity;
			// Bounds are assigned before the current values, and the values go through their
			// properties, so a nonzero start value already raises a change notification inside the
			// constructor; a zero start value equals the field default and raises none.
			Quantity = quantity;
			this._minAdditionalProductQuantity = minAdditionalProductQuantity;
			this._maxAdditionalProductQuantity = maxAdditionalProductQuantity;
			AdditionalProductQuantity = additionalProductQuantity;
			_minUnitPrice = minUnitPrice;
			_maxUnitPrice = maxUnitPrice;
			UnitPrice = unitPrice;
			_unitPriceDecimalAllowed = unitPriceDecimalAllowed;
			EnabledActions = enabledActions;
		}

		public virtual bool DisplayQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _displayQuantity;
			}
		}

		public virtual int MinQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _minQuantity;
			}
		}

		public virtual int MaxQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _maxQuantity;
			}
		}

		public virtual int Quantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _quantity;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				// Reading through the property rather than the field repeats the disposed check;
				// writing back an equal value returns without notifying.
				if (Quantity != value)
				{
					_quantity = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Quantity"));
				}
			}
		}

		public virtual int MinAdditionalProductQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _minAdditionalProductQuantity;
			}
		}

		public virtual int MaxAdditionalProductQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _maxAdditionalProductQuantity;
			}
		}

		public virtual int AdditionalProductQuantity
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _additionalProductQuantity;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (AdditionalProductQuantity != value)
				{
					this._additionalProductQuantity = value;
					OnPropertyChanged(new PropertyChangedEventArgs("AdditionalProductQuantity"));
				}
			}
		}

		public virtual decimal MinUnitPrice
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _minUnitPrice;
			}
		}

		public virtual decimal MaxUnitPrice
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _maxUnitPrice;
			}
		}

		public virtual decimal UnitPrice
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _unitPrice;
			}
			set
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				if (UnitPrice != value)
				{
					_unitPrice = value;
					OnPropertyChanged(new PropertyChangedEventArgs("UnitPrice"));
				}
			}
		}

		public virtual bool UnitPriceDecimalAllowed
		{
			get
			{
				if (Disposed)
				{
					throw new ObjectDisposedException(GetType().Name);
				}
				return _unitPriceDecimalAllowed;
			}
		}

		public virtual EnabledActions4AdditionalProductWindowEnum EnabledActions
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
					OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
				}
			}
		}
	}
}
