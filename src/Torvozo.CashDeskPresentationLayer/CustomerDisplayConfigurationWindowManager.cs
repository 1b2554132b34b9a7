using System;
using TorvoZo.Windows.Forms;


namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// Central view manager class for the features displayed in dialog FormCustomerDisplayConfiguration.
	/// </summary>
	public class CustomerDisplayConfigurationWindowManager : SecondaryWindowManager, ICustomerDisplayConfigurationWindowManager
	{
		/// <summary>
		/// Builds an instance of the manager class.
		/// </summary>
		public CustomerDisplayConfigurationWindowManager()
			: base()
		{
			// Uses the big secondary window size from the shared helper.
			this.Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;
		}


		private bool _CustomerDisplayEnabled;

		/// <summary>
		/// Indicates if the customer display is enabled or not
		/// </summary>
		public virtual bool CustomerDisplayEnabled
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_CustomerDisplayEnabled);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				// Raises the event even if the value is unchanged; the form writes it back to the
				// check box, whose CheckedChanged only fires on a real change, so no loop results.
				_CustomerDisplayEnabled = value;
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("CustomerDisplayEnabled"));
			}
		}


		OneToOneRelationStruct[] _availableDisplayTypes;

		/// <summary>
		/// Gets or sets the available display types which can be selected by the user.
		/// </summary>
		public virtual OneToOneRelationStruct[] AvailableDisplayTypes
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_availableDisplayTypes);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				// Reference comparison: assigning a different array with the same items still
				// raises the event and makes the form refill its list.
				if ((this.AvailableDisplayTypes != value))
				{
					_availableDisplayTypes = value;

					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableDisplayTypes"));
				}
			}
		}

		OneToOneRelationStruct _DisplayType;

		/// <summary>
		/// Gets or sets the display type which can be selected by the user.
		/// </summary>
		public virtual OneToOneRelationStruct DisplayType
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_DisplayType);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				// Compares only RelatedObject, so a value with the same related object but other
				// display data is dropped and raises no change event.
				if (this.DisplayType.RelatedObject != value.RelatedObject)
				{
					_DisplayType = value;

					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DisplayType"));
				}
			}
		}


		OneToOneRelationStruct[] _availableCommunicationChannels;

		/// <summary>
		/// Gets or sets the available communication channels which can be selected by the user.
		/// </summary>
		public virtual OneToOneRelationStruct[] AvailableCommunicationChannels
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_availableCommunicationChannels);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				// Reference comparison, as for AvailableDisplayTypes: a new array always triggers
				// a refill of the channel list in the form.
				if ((this.AvailableCommunicationChannels != value))
				{
					_availableCommunicationChannels = value;

					OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableCommunicationChannels"));
				}
			}
		}


		OneToOneRelationStruct _CommunicationChannel;

		/// <summary>
		/// Gets or sets the communication channel which can be selected by the user.
		/// </summary>
		public virtual OneToOneRelationStruct CommunicationChannel
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_CommunicationChannel);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				// Unlike DisplayType, this setter raises PropertyChanged on every assignment, even
				// when the same channel is set again.
				_CommunicationChannel = value;

				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("CommunicationChannel"));
			}
		}

		/// <summary>
		/// Starts as an empty string, not null, so the bound text box gets text before any value is
		/// set.
		/// </summary>
		private string _EndTransactionMessageLine1 = String.Empty;

		/// <summary>
		/// Gets or sets the first line of the message to be displayed at the end of transaction.
		/// </summary>
		public virtual string EndTransactionMessageLine1
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_EndTransactionMessageLine1);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				_EndTransactionMessageLine1 = value;

				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("EndTransactionMessageLine1"));
			}
		}


		private string _EndTransactionMessageLine2 = String.Empty;

		/// <summary>
		/// Gets or sets the second line of the message to be displayed at the end of transaction.
		/// </summary>
		public virtual string EndTransactionMessageLine2
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_EndTransactionMessageLine2);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				_EndTransactionMessageLine2 = value;

				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("EndTransactionMessageLine2"));
			}
		}


		/// <summary>
		/// Starts at zero, matching the numeric box's initial value in the form.
		/// </summary>
		private int _displayTimeEndTransactionMessage;

		/// <summary>
		/// Gets or sets the display time linked to the message to be displayed at the end of transaction.
		/// </summary>
		public virtual int DisplayTimeEndTransactionMessage
		{
			get
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				return (_displayTimeEndTransactionMessage);
			}
			set
			{
				if (this.Disposed)
				{
					throw new ObjectDisposedException(this.GetType().Name);
				}

				_displayTimeEndTransactionMessage = value;
				
				OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DisplayTimeEndTransactionMessage"));
			}
		}

		/// <summary>
		/// Indicates if the customer display configuration which has been entered by the user is valid.
		/// </summary>
		/// <returns>The error code</returns>
		public virtual CustomerDisplayConfigurationValidityEnum IsCustomerDisplayConfigurationValid()
		{
			if (this.Disposed)
			{
				throw new System.ObjectDisposedException(this.GetType().Name);
			}

			// Always reports a valid configuration; the form cancels closing only on
			// CommunicationChannelIsNotValid, so with this class an OK press always closes.
			return (CustomerDisplayConfigurationValidityEnum.CustomerDisplayConfigurationIsValid);
		}
		
	}
}
