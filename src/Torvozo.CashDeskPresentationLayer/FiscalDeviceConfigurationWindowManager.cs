using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Manager for configuring a fiscal device.
    /// </summary>
    public class FiscalDeviceConfigurationWindowManager
        : SecondaryWindowManager, IFiscalDeviceConfigurationWindowManager
    {
        /// <summary>
        /// Initializes a new instance of <see
        ///  cref="FiscalDeviceConfigurationWindowManager" /> class.
        /// </summary>
        public FiscalDeviceConfigurationWindowManager()
        {
            // Uses the big secondary-window size from the shared presentation helper so this
            // dialog fits both channel panels and the device ID row.
            Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;
        }


        /// <summary>
        /// Gets or sets the communication channel of the device.
        /// </summary>
        public virtual string CommunicationChannel
        {
            get
            {
                // Every accessor throws once the manager is disposed, so a form still bound to it
                // fails loudly instead of reading stale state.
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _CommunicationChannel;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _CommunicationChannel = value;
                // Raised on every set, even when the value is unchanged; the form reacts by
                // rewriting the text box, so equal values cause a harmless refresh.
                OnPropertyChanged(new PropertyChangedEventArgs("CommunicationChannel"));
            }
        }
        /// <summary>
        /// Starts empty rather than null so the form can copy it straight into a text box on the
        /// first "AllProperties" refresh.
        /// </summary>
        private string _CommunicationChannel = string.Empty;


        /// <summary>
        /// Gets or sets if the list of available communication channels shall be used or not.
        /// </summary>
        public virtual bool UseAvailableCommunicationChannels
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _UseAvailableCommunicationChannels;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _UseAvailableCommunicationChannels = value;
                // The form listens for this name to switch between the text box panel and the
                // combobox panel.
                OnPropertyChanged(new PropertyChangedEventArgs("UseAvailableCommunicationChannels"));
            }
        }
        private bool _UseAvailableCommunicationChannels;

        /// <summary>
        /// Gets or sets the list of available communication channels.
        /// </summary>
        /// <seealso cref="P:UseAvailableCommunicationChannels" />
        public virtual OneToOneRelationStruct[] AvailableCommunicationChannels
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _availableCommunicationChannels;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                // Compares array references, not contents, so assigning a new array with the same
                // entries still raises the event and refills the list.
                if (AvailableCommunicationChannels != value)
                {
                    _availableCommunicationChannels = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("AvailableCommunicationChannels"));
                }
            }
        }
        private OneToOneRelationStruct[] _availableCommunicationChannels;


        /// <summary>
        /// Gets or sets the ID of the device.
        /// </summary>
        public virtual string DeviceId
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _DeviceId;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _DeviceId = value;
                OnPropertyChanged(new PropertyChangedEventArgs("DeviceId"));
            }
        }
        private string _DeviceId = string.Empty;


        /// <summary>
        /// Checks whether the current configuration is valid.
        /// </summary>
        public virtual FiscalDeviceConfigurationValidityEnum IsFiscalDeviceConfigurationValid()
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            // The base implementation accepts any configuration; the form only cancels closing for
            // the two invalid results, so derived managers must return those to keep the dialog
            // open.
            return FiscalDeviceConfigurationValidityEnum.FiscalDeviceConfigurationIsValid;
        }

        /// <summary>
        /// This method is invoked when the service dialog needs to be showed.
        /// </summary>
        /// <param name="windowsHandle">Is the windows handle of the parent window of the service
        ///  dialog.</param>
        public virtual void OnFiscalDeviceServiceDialogRequired(IntPtr windowsHandle)
        {
        }
    }
}
