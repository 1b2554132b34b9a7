namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages PaymentTerminalConfigurationWindow.
    /// </summary>
    public interface IPaymentTerminalConfigurationWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets if PaymentTerminal is enabled.
        /// </summary>
        bool PaymentTerminalEnabled
        {
            // Enabled or disabled, the remaining terminal settings are stored either way.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets a string which identifies the communication channel.
        /// </summary>
        string CommunicationChannel
        {
            // The channel can be typed in directly, or picked from AvailableCommunicationChannels
            // when UseAvailableCommunicationChannels is set.
            get;
            set;
        }

        /// <summary>
        /// Gets the available communication channels.
        /// </summary>
        OneToOneRelationStruct[] AvailableCommunicationChannels
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets if available communication channels are selected or not.
        /// </summary>
        bool UseAvailableCommunicationChannels
        {
            // Chooses between the typed CommunicationChannel value and a pick from the available
            // list.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the device id.
        /// </summary>
        string DeviceId
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets if PaymentTerminal execution needs to wait the result.
        /// </summary>
        bool WaitResult
        {
            // Together with DoNotCreateOperationInCaseOfError, decides how the sale goes on when
            // the terminal is slow or fails.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets if PaymentTerminal operation does not need to be created if problem occur during PaymentTerminal communication.
        /// </summary>
        bool DoNotCreateOperationInCaseOfError
        {
            // When set, a terminal communication error leaves no operation behind.
            get;
            set;
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Gets the payment terminal configuration validity.
        /// </summary>
        /// <returns>A PaymentTerminalConfigurationValidityEnum.</returns>
        PaymentTerminalConfigurationValidityEnum IsPaymentTerminalConfigurationValid();

        #endregion

    }

    /// <summary>
    /// Describes the PaymentTerminal configuration validity.
    /// </summary>
    public enum PaymentTerminalConfigurationValidityEnum
    {
        /// <summary>
        /// PaymentTerminal configuration is valid.
        /// </summary>
        PaymentTerminalConfigurationIsValid,
        /// <summary>
        /// Channel is invalid.
        /// </summary>
        CommunicationChannelIsNotValid,
        /// <summary>
        /// DeviceId is invalid.
        /// </summary>
        DeviceIdIsNotValid,
        InvalidValues,
        ConfigurationModificationRefused,
        Valid = PaymentTerminalConfigurationIsValid,
    }
}
