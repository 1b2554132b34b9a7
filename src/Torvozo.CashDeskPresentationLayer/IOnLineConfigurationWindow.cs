namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages OnLineConfigurationWindow.
    /// </summary>
    public interface IOnLineConfigurationWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets whether to use standard configuration.
        /// </summary>
        bool UseStandardConfiguration
        {
            // Standard and extended settings each have their own server, protocol, port, timeout
            // and service list, and each field has a matching IsNotValid value in
            // OnLineConfigurationValidityEnum.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the address of the standard configuration server.
        /// </summary>
        string StandardConfigurationServer
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether to use secured protocol.
        /// </summary>
        bool StandardConfigurationUseSecuredProtocol
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the network port number to use.
        /// </summary>
        int StandardConfigurationPortNumber
        {
            // An int, so a value outside the network port range can be stored and is left for
            // IsOnLineConfigurationValid to report.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the timeout counted in seconds.
        /// </summary>
        int StandardConfigurationTimeoutInSeconds
        {
            // Counted in seconds, so a value of 30 means thirty seconds, not milliseconds.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the list of standard configuration's on line services.
        /// </summary>
        OnLineService[] StandardConfigurationOnLineServices
        {
            // Each service in the list can be checked on its own with IsOnLineServiceValid and
            // formatted with GetOnLineServiceFullAddress.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether it is allowed to use extended configuration.
        /// </summary>
        bool IsExtendedConfigurationAllowed
        {
            // Kept apart from UseExtendedConfiguration, so one flag says whether the extended
            // setup may be chosen and the other whether it is chosen.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether to use extended configuration when standard is not satisfactory.
        /// </summary>
        bool UseExtendedConfiguration
        {
            // Extended settings mirror the standard ones field by field, with their own validity
            // values from UseExtendedConfigurationIsNotSupported to
            // ExtendedConfigurationOnLineServicesAreNotValid.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the address of the extended configuration server.
        /// </summary>
        string ExtendedConfigurationServer
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether to use secured protocol.
        /// </summary>
        bool ExtendedConfigurationUseSecuredProtocol
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the network port number to use.
        /// </summary>
        int ExtendedConfigurationPortNumber
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the timeout counted in seconds.
        /// </summary>
        int ExtendedConfigurationTimeoutInSeconds
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the list of extended configuration's on line services.
        /// </summary>
        OnLineService[] ExtendedConfigurationOnLineServices
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the value of the client's shortname.
        /// </summary>
        string ClientShortNameLabel
        {
            // Holds text for the label beside the short name, while ClientShortName holds the
            // short name itself.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the client's shortname.
        /// </summary>
        string ClientShortName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the sale profile's shortname.
        /// </summary>
        string ClientUserShortName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the sale profile's password.
        /// </summary>
        string ClientUserPassword
        {
            // Held as a plain string in this contract and checked by ClientUserPasswordIsNotValid.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the point of sale's shortname.
        /// </summary>
        string PointOfSaleShortName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether to use key login.
        /// </summary>
        bool UseKeyLogin
        {
            // The key login reader type and port below have their own validity values,
            // KeyLoginReaderTypeIsNotValid and KeyLoginPortIsNotValid.
            get;
            set;
        }

        /// <summary>
        /// Gets available keylogin reader types.
        /// </summary>
        OneToOneRelationStruct[] AvailableKeyLoginReaderTypes
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the keylogin reader type.
        /// </summary>
        OneToOneRelationStruct KeyLoginReaderType
        {
            // Expected to be one of the entries in AvailableKeyLoginReaderTypes.
            get;
            set;
        }

        /// <summary>
        /// Gets the keylogin reader ports.
        /// </summary>
        OneToOneRelationStruct[] AvailableKeyLoginPorts
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the keylogin reader port.
        /// </summary>
        OneToOneRelationStruct KeyLoginPort
        {
            // Expected to be one of the entries in AvailableKeyLoginPorts.
            get;
            set;
        }
        /// <summary>
        /// Gets or sets a value that identifies the control which should get the flocus.
        /// </summary>
        Controls4OnLineConfigurationWindowEnum FocusedControl
        {
            // Lets the manager move focus to a given control, for example the one an invalid
            // validity result points to.
            get;
            set;
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Formats the on line service full address.
        /// </summary>
        /// <param name="onLineService">On line service to be inspected.</param>
        /// <returns>Full service address.</returns>
        string GetOnLineServiceFullAddress(OnLineService onLineService);

        /// <summary>
        /// Gets the on line service validity.
        /// </summary>
        /// <param name="onLineService">On line service to be inspected.</param>
        /// <returns>Service validity.</returns>
        OnLineServiceValidityEnum IsOnLineServiceValid(OnLineService onLineService);

        /// <summary>
        /// Gets the on line configuration validity.
        /// </summary>
        /// <returns>Configuration validity.</returns>
        OnLineConfigurationValidityEnum IsOnLineConfigurationValid();

        #endregion
    }

    /// <summary>
    /// Describes the online configuration validity.
    /// </summary>
    public enum OnLineConfigurationValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        AllIsOK,
        /// <summary>
        /// Use standard configuration validity.
        /// </summary>
        UseStandardConfigurationIsNotSupported,
        /// <summary>
        /// Standard configuration server validity.
        /// </summary>
        StandardConfigurationServerIsNotValid,
        /// <summary>
        /// Standard configuration secured protocol validity.
        /// </summary>
        StandardConfigurationUseSecuredProtocolIsNotValid,
        /// <summary>
        /// Standard configuration port number validity.
        /// </summary>
        StandardConfigurationPortNumberIsNotValid,
        /// <summary>
        /// Standard configuration's timeout validity.
        /// </summary>
        StandardConfigurationTimeoutInSecondsIsNotValid,
        /// <summary>
        /// Standard configuration's on line services validity.
        /// </summary>
        StandardConfigurationOnLineServicesAreNotValid,
        /// <summary>
        /// Use Exnteded configuration validity.
        /// </summary>
        UseExtendedConfigurationIsNotSupported,
        /// <summary>
        /// Extended configuration server validity.
        /// </summary>
        ExtendedConfigurationServerIsNotValid,
        /// <summary>
        /// Extended configuration secured protocol validity.
        /// </summary>
        ExtendedConfigurationUseSecuredProtocolIsNotValid,
        /// <summary>
        /// Extended configuration port number validity.
        /// </summary>
        ExtendedConfigurationPortNumberIsNotValid,
        /// <summary>
        /// Extended configuration's timeout validity.
        /// </summary>
        ExtendedConfigurationTimeoutInSecondsIsNotValid,
        /// <summary>
        /// Extended configuration's on line services validity.
        /// </summary>
        ExtendedConfigurationOnLineServicesAreNotValid,
        /// <summary>
        /// Client's shortname validity.
        /// </summary>
        ClientShortNameIsNotValid,
        /// <summary>
        /// Client user short name validity.
        /// </summary>
        ClientUserShortNameIsNotValid,
        /// <summary>
        /// Client user password validity.
        /// </summary>
        ClientUserPasswordIsNotValid,
        /// <summary>
        /// Point of sale's short name validity.
        /// </summary>
        PointOfSaleShortNameIsNotValid,
        /// <summary>
        /// Use key login validity.
        /// </summary>
        UseKeyLoginIsNotValid,
        /// <summary>
        /// Keylogin reader type validity.
        /// </summary>
        KeyLoginReaderTypeIsNotValid,
        /// <summary>
        /// Keylogin port validity.
        /// </summary>
        KeyLoginPortIsNotValid
    }

    /// <summary>
    /// Describes the online service validity.
    /// </summary>
    public enum OnLineServiceValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        AllIsOK,
        /// <summary>
        /// Server validity.
        /// </summary>
        ServerIsNotValid,
        /// <summary>
        /// Use secured protocol validity.
        /// </summary>
        UseSecuredProtocolIsNotValid,
        /// <summary>
        /// Port number validity.
        /// </summary>
        PortNumberIsNotValid,
        /// <summary>
        /// Address validity.
        /// </summary>
        ServiceAddressIsNotValid,
        /// <summary>
        /// Timeout validity.
        /// </summary>
        TimeoutInSecondsIsNotValid
    }
}
