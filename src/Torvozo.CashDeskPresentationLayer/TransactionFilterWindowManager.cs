using System;
using System.Drawing;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// This manager manages all objects and messages-handling between the TransactionFilterWindowManager and the CashDeskFilterWindow.
	/// </summary>
	public class TransactionFilterWindowManager : SecondaryWindowManager, ITransactionFilterWindowManager
	{
		#region members

		/// <summary>
		/// These values index texts in localization domain 3, so their order must match the stored
		/// entries.
		/// </summary>
		private enum LocalizationEnum
		{
			TitleText,
			PluralText,
			DefinitionText
		}

		private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
		private System.Drawing.Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
		/// <summary>
		/// Both filters start as "any", so a fresh transaction filter matches everything.
		/// </summary>
		private bool _indifferentNumber = true;
		private bool _indifferentAmount = true;
		private int _number;
		private decimal _amount;
		private string _amountLabel = String.Empty;
		private Controls4TransactionFilterWindowEnum _enabledControls;

		private const int _cLocalizationDomain  = 3;
		#endregion

		#region Properties
		/// <summary>
		/// this property holds the state if the transaction-number is indifferent.
		/// </summary>
		public virtual System.Boolean IndifferentNumber
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _indifferentNumber;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// The setter notifies even when the value is unchanged; the window's checkbox
				// handler writes back the same value, which raises this event again but does not
				// loop, since setting an unchanged Checked state raises no further CheckedChanged.
				_indifferentNumber = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("IndifferentNumber"));
			}
		}

		/// <summary>
		/// this property holds the transaction-number.
		/// </summary>
		public virtual System.Int32 Number
		{
			get 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				return _number;
			}
			set 
			{
				if(Disposed)
					throw new ObjectDisposedException(GetType().Name);
				// An unchanged number raises no event, which ends the round trip between the
				// numeric box and the manager.
				if(_number != value)
				{
					_number = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Number"));
				}
			}
		}

		/// <summary>
		/// this property holds the state if the transaction-amount is indifferent.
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
				if(_amountLabel != value)
				{
					_amountLabel = value;
					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AmountLabel"));
				}
			}
		}

		/// <summary>
		/// this property holds the flags which control if the window controls are enabled or disabled.
		/// </summary>
		public virtual Controls4TransactionFilterWindowEnum EnabledControls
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
				_enabledControls = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("EnabledControls"));
			}
		}
		#endregion

		#region Constructors
		/// <summary>
		/// the default constructor of the TransactionFilterWindowManager initializes the size, the icon, the title and text of this manager.
		/// </summary>
		public TransactionFilterWindowManager()
		{
			Size			= PresentationLayerHelper.cSecondaryWindowSmallSize; 
			TitleIcon       = _defaultIcon;
			TitleText       = FindMessage(LocalizationEnum.TitleText);
			DefinitionImage = _defaultImage; 
			DefinitionText  = FindMessage(LocalizationEnum.DefinitionText); 
		}
		#endregion

		# region Methods

		#region static
		private static string FindMessage(TransactionFilterWindowManager.LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion

		#region Destruction
		protected override void Dispose( bool disposing )
		{
			// Icon and image are released only once, on the first explicit disposal; base disposal
			// still runs every time.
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
