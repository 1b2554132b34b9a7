/*
 * Holds the state of a payment-type filter window. That state is lists of payment types,
 * attributes and attribute values with one selection each, a filter amount with an "indifferent"
 * flag and a display label, and flags for which controls are enabled. Every property throws
 * ObjectDisposedException once the manager is disposed. Every setter raises PropertyChanged under
 * the property's own name so a bound window can follow. The lists, amount, label and flag raise
 * only on a real change, while the three selections and EnabledControls raise on every assignment.
 * The constructor sets the window's size, icon, image, title and definition text, and Dispose
 * releases the icon and image.
 */
using System;
using System.Drawing;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// This manager manages all objects and messages-handling between the PaymentTypeFilterWindowManager and the CashDeskFilterWindow.
	/// </summary>
	public class PaymentTypeFilterWindowManager : SecondaryWindowManager, IPaymentTypeFilterWindowManager
	{
		#region Members
		/// <summary>
		/// Member order gives the text index used by FindMessage: TitleText is 0, PluralText is 1
		/// and DefinitionText is 2.
		/// </summary>
		private enum LocalizationEnum
		{
			TitleText,
			PluralText,
			DefinitionText
		}

		/// <summary>
		/// Field initializers run before the constructor body, so the icon and image are ready when
		/// it assigns TitleIcon and DefinitionImage. Each instance loads its own pair, and Dispose
		/// releases them.
		/// </summary>
		private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
		private System.Drawing.Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
		/// <summary>
		/// Starts true, so the amount filter is indifferent until a caller clears the flag.
		/// </summary>
		private bool _indifferentAmount = true;
		private string _amountLabel = String.Empty;
		private OneToOneRelationStruct[] _paymentTypes;
		private OneToOneRelationStruct _selectedPaymentType;
		private Decimal _amount;
		private OneToOneRelationStruct[] _attributes;
		private OneToOneRelationStruct _selectedAttribute;
		private OneToOneRelationStruct[] _attributeValues;
		private OneToOneRelationStruct _selectedAttributeValue;
		/// <summary>
		/// Starts as the enum's zero value until a caller sets it.
		/// </summary>
		private Controls4PaymentTypeFilterWindowEnum _enabledControls;

		private const int _cLocalizationDomain  = 6;
		#endregion

		#region Properties
		/// <summary>
		/// this property holds all available payment-types.
		/// </summary>
		public virtual OneToOneRelationStruct[] PaymentTypes
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _paymentTypes;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// Arrays are compared by reference. Assigning a new array with the same items
				// still raises the event, while changing items inside the current array raises
				// nothing.
				if(_paymentTypes != value)
				{
					_paymentTypes = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("PaymentTypes"));
				}
			}
		}

		/// <summary>
		/// this property holds the selected payment-type.
		/// </summary>
		public virtual OneToOneRelationStruct SelectedPaymentType
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _selectedPaymentType;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// There is no equality check here, so re-assigning the current selection still
				// raises SelectedPaymentType.
				_selectedPaymentType = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("SelectedPaymentType"));
			}
		}

		/// <summary>
		/// this property holds the state if the filter-amount is indifferent.
		/// </summary>
		public virtual System.Boolean IndifferentAmount
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _indifferentAmount;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				if(_indifferentAmount != value)
				{
					_indifferentAmount = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("IndifferentAmount"));
				}
			}
		}
	
		/// <summary>
		/// this property holds the filter-amount.
		/// </summary>
		public virtual Decimal Amount
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _amount;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// Decimals compare by value, so going from 1.0 to 1.00 counts as no change and
				// raises no event.
				if(_amount != value)
				{
					_amount = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Amount"));
				}
			}
		}

		/// <summary>
		/// this property holds the label of the filter-amount.
		/// </summary>
		public virtual System.String AmountLabel
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _amountLabel;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// String inequality compares contents, so assigning an equal string raises
				// nothing.
				if(_amountLabel != value)
				{
					_amountLabel = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AmountLabel"));
				}
			}
		}

		/// <summary>
		/// this property holds all available attributes.
		/// </summary>
		public virtual OneToOneRelationStruct[] Attributes
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _attributes;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// Uses the same reference comparison as PaymentTypes: a new array always raises,
				// and in-place edits never do.
				if(_attributes != value)
				{
					_attributes = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Attributes"));
				}
			}
		}

		/// <summary>
		/// this property holds the selected attribute.
		/// </summary>
		public virtual OneToOneRelationStruct SelectedAttribute
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _selectedAttribute;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// Like SelectedPaymentType, this raises on every assignment.
				_selectedAttribute = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("SelectedAttribute"));
			}
		}

		/// <summary>
		/// this property holds all available attribute-values.
		/// </summary>
		public virtual OneToOneRelationStruct[] AttributeValues
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _attributeValues;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				if(_attributeValues != value)
				{
					_attributeValues = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AttributeValues"));
				}
			}
		}

		/// <summary>
		/// this property holds the selected attribute-value.
		/// </summary>
		public virtual OneToOneRelationStruct SelectedAttributeValue
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _selectedAttributeValue;
			}
			set
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
					
				// Also unchecked, so every assignment raises SelectedAttributeValue.
				_selectedAttributeValue = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("SelectedAttributeValue"));
			}
		}

		/// <summary>
		/// this property holds the flags which control if the window controls are enabled or disabled.
		/// </summary>
		public virtual Controls4PaymentTypeFilterWindowEnum EnabledControls
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _enabledControls;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// Always raises, even when the flags are unchanged.
				_enabledControls = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("EnabledControls"));
			}
		}
		#endregion
		
		#region Constructors
		/// <summary>
		/// the default constructor of the PaymentTypeFilterWindowManager initializes the size, the icon, the title and text of this manager.
		/// </summary>
		public PaymentTypeFilterWindowManager()
		{
			Size			= PresentationLayerHelper.cSecondaryWindowSmallSize;
			TitleIcon       = _defaultIcon;
			// The title and definition texts are entries 0 and 2 of this class's localization
			// domain.
			TitleText       = FindMessage(LocalizationEnum.TitleText);
			DefinitionImage = _defaultImage;
			DefinitionText  = FindMessage(LocalizationEnum.DefinitionText);
		}
		#endregion
		
		# region Methods

		#region static
		private static string FindMessage(PaymentTypeFilterWindowManager.LocalizationEnum localizationNumber)
		{
			// The enum value is passed as its integer index within this class's domain, so
			// reordering LocalizationEnum changes which text is shown.
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion

		#region Destruction
		protected override void Dispose( bool disposing )
		{
			// The Disposed check makes a second Dispose call skip the icon and image, which were
			// already released; base.Dispose is still called every time.
			if(!Disposed)
			{
				if( disposing )
				{
					_defaultIcon.Dispose();
					_defaultImage.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
		#endregion
	}
}
