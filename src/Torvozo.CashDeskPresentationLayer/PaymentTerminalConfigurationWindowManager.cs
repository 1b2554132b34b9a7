/*
 * Holds the payment terminal settings that the configuration form edits, as a
 * SecondaryWindowManager that implements IPaymentTerminalConfigurationWindowManager. Every
 * property throws ObjectDisposedException once the manager is disposed. When set, each property
 * raises PropertyChanged under its own name, which the form uses to refresh only the matching
 * control. AvailableCommunicationChannels alone skips the notification when the same array
 * reference is assigned again. IsPaymentTerminalConfigurationValid returns valid, and the members
 * are virtual for derived managers to override.
 */
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    #region Public Classes

    public class PaymentTerminalConfigurationWindowManager : SecondaryWindowManager, IPaymentTerminalConfigurationWindowManager
    {
       #region Fields

        private bool _PaymentTerminalEnabled;
        /// <summary>
        /// The string settings start empty rather than null; their setters accept any value, null
        /// included, without checks.
        /// </summary>
        private string _CommunicationChannel = string.Empty;
        private bool _UseAvailableCommunicationChannels;
        /// <summary>
        /// Null until assigned; the form ignores a null list and keeps the one it has.
        /// </summary>
        private OneToOneRelationStruct[] _availableCommunicationChannels;
        private string _DeviceId = string.Empty;
        private bool _WaitResult;
        private bool _DoNotCreateOperationInCaseOfError;

       #endregion Fields

       #region Properties

        public virtual bool PaymentTerminalEnabled
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._PaymentTerminalEnabled;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                this._PaymentTerminalEnabled = value;

                // Raised on every set, even when the value is unchanged; the form then rewrites
                // the checkbox with the same value.
                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("PaymentTerminalEnabled"));
            }
        }

        /// <summary>
        /// Compared with each list entry's RelatedObject string when the form is in list mode.
        /// </summary>
        public virtual string CommunicationChannel
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._CommunicationChannel;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                this._CommunicationChannel = value;

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("CommunicationChannel"));
            }
        }

        /// <summary>
        /// Decides whether the form shows the channel picker or the free-text channel box.
        /// </summary>
        public virtual bool UseAvailableCommunicationChannels
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._UseAvailableCommunicationChannels;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                this._UseAvailableCommunicationChannels = value;

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("UseAvailableCommunicationChannels"));
            }
        }

        public virtual OneToOneRelationStruct[] AvailableCommunicationChannels
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._availableCommunicationChannels;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                // This is a reference comparison. A new array with the same contents still raises
                // the notification, but assigning the same array again does not, even if its
                // elements were changed in place.
                if (this.AvailableCommunicationChannels != value)
                {
                    this._availableCommunicationChannels = value;

                    // The form refills its picker and selects the current channel again on this
                    // notification.
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AvailableCommunicationChannels"));
                }
            }
        }

        public virtual string DeviceId
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._DeviceId;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                // Written as given; the form, not this setter, checks that the trimmed id is
                // non-empty.
                this._DeviceId = value;

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DeviceId"));
            }
        }

        public virtual bool WaitResult
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._WaitResult;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                this._WaitResult = value;

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("WaitResult"));
            }
        }

        public virtual bool DoNotCreateOperationInCaseOfError
        {
            get
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                return this._DoNotCreateOperationInCaseOfError;
            }

            set
            {
                if (this.Disposed)
                {
                    throw new System.ObjectDisposedException(this.GetType().Name);
                }

                this._DoNotCreateOperationInCaseOfError = value;

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("DoNotCreateOperationInCaseOfError"));
            }
        }

       #endregion Properties

       #region Constructors

        /// <summary>
        /// Initializes a new instance of the PaymentTerminalConfigurationWindowManager class.
        /// </summary>
        public PaymentTerminalConfigurationWindowManager()
        {
            // Sets the dialog size from a shared presentation-layer constant.
            this.Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;
        }

       #endregion Constructors

       #region Methods

        /// <summary>
        /// Without an override this returns PaymentTerminalConfigurationIsValid, so the form's
        /// OnClosing never cancels an OK close; throws if disposed.
        /// </summary>
        public virtual PaymentTerminalConfigurationValidityEnum IsPaymentTerminalConfigurationValid()
        {
            if (this.Disposed)
            {
                throw new System.ObjectDisposedException(this.GetType().Name);
            }

            return PaymentTerminalConfigurationValidityEnum.PaymentTerminalConfigurationIsValid;
        }

        /// <summary>
        /// Empty hook that does nothing unless a derived manager overrides it.
        /// </summary>
        public virtual void OnPaymentTerminalServiceDialogRequired(System.IntPtr windowsHandle)
        {
        }

       #endregion Methods
    }

    #endregion Public Classes
}
