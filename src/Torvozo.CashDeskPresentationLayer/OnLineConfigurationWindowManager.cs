/*
 * Holds the state behind an online-configuration secondary window. It covers two parallel sets of
 * connection settings (standard and extended), client and user credentials, a point-of-sale name,
 * key-login reader and port choices, and the control that should have focus. Every getter and
 * setter first calls CheckDisposed, so any access after the base window manager is disposed throws
 * ObjectDisposedException. Each setter compares the new value with the current one and raises
 * PropertyChanged with the property's name only when they differ. Views bound to this object
 * therefore refresh only on real changes. The three virtual query methods return fixed results
 * here and do not read the stored settings.
 */
using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Window manager exposing the online-configuration settings as change-notifying properties. It
    /// inherits window handling and the Disposed flag from SecondaryWindowManager.
    /// </summary>
    public class OnLineConfigurationWindowManager : SecondaryWindowManager, IOnLineConfigurationWindowManager
    {

        #region Construction

        public OnLineConfigurationWindowManager()
        {
            // Uses the shared large secondary-window size so this window has room for both
            // configuration sets and the key-login fields.
            Size = PresentationLayerHelper.cSecondaryWindowBigSize;
        }

        #endregion Construction

        #region Properties

        /// <summary>
        /// Defaults to true through its field initializer. Nothing in this class ties it to
        /// UseExtendedConfiguration, so both flags can be true at the same time.
        /// </summary>
        public virtual bool UseStandardConfiguration
        {
            get
            {
                CheckDisposed();
                return _useStandardConfiguration;
            }
            set
            {
                CheckDisposed();
                // Compares through the getter rather than the field, so CheckDisposed runs a
                // second time; the result is the same as reading the field.
                if (UseStandardConfiguration != value)
                {
                    _useStandardConfiguration = value;
                    // The string passed to the event args must match the property name exactly. If
                    // the property is renamed and this literal is not, bound views stop receiving
                    // updates for it.
                    OnPropertyChanged(new PropertyChangedEventArgs("UseStandardConfiguration"));
                }
            }
        }
        /// <summary>
        /// String inequality in C# compares content, so assigning an equal string held in a
        /// different instance raises no event. Null and the empty string count as different values,
        /// so switching between them does raise it.
        /// </summary>
        public virtual string StandardConfigurationServer
        {
            get
            {
                CheckDisposed();
                return _standardConfigurationServer;
            }
            set
            {
                CheckDisposed();
                if (StandardConfigurationServer != value)
                {
                    _standardConfigurationServer = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StandardConfigurationServer"));
                }
            }
        }
        /// <summary>
        /// Starts false. Only the flag is stored; nothing here changes the port or server when it
        /// flips.
        /// </summary>
        public virtual bool StandardConfigurationUseSecuredProtocol
        {
            get
            {
                CheckDisposed();
                return _standardConfigurationUseSecuredProtocol;
            }
            set
            {
                CheckDisposed();
                if (StandardConfigurationUseSecuredProtocol != value)
                {
                    _standardConfigurationUseSecuredProtocol = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StandardConfigurationUseSecuredProtocol"));
                }
            }
        }
        /// <summary>
        /// No range check is applied. Zero, the field's default, as well as negative numbers or
        /// values above 65535 are stored and announced like any other change.
        /// </summary>
        public virtual int StandardConfigurationPortNumber
        {
            get
            {
                CheckDisposed();
                return _standardConfigurationPortNumber;
            }
            set
            {
                CheckDisposed();
                if (StandardConfigurationPortNumber != value)
                {
                    _standardConfigurationPortNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StandardConfigurationPortNumber"));
                }
            }
        }
        /// <summary>
        /// Starts at 30 through its field initializer. Any int, including zero or negative, is
        /// accepted unchanged.
        /// </summary>
        public virtual int StandardConfigurationTimeoutInSeconds
        {
            get
            {
                CheckDisposed();
                return _standardConfigurationTimeoutInSeconds;
            }
            set
            {
                CheckDisposed();
                if (StandardConfigurationTimeoutInSeconds != value)
                {
                    _standardConfigurationTimeoutInSeconds = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StandardConfigurationTimeoutInSeconds"));
                }
            }
        }
        /// <summary>
        /// Array inequality is reference comparison. Assigning a new array with identical contents
        /// still raises PropertyChanged. Editing elements of the array returned by the getter
        /// changes the stored data without any notification, because the getter hands out the
        /// stored reference itself.
        /// </summary>
        public virtual OnLineService[] StandardConfigurationOnLineServices
        {
            get
            {
                CheckDisposed();
                return _standardConfigurationOnLineServices;
            }
            set
            {
                CheckDisposed();
                if (StandardConfigurationOnLineServices != value)
                {
                    _standardConfigurationOnLineServices = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StandardConfigurationOnLineServices"));
                }
            }
        }

        /// <summary>
        /// Starts true. Setting it to false only updates this flag; UseExtendedConfiguration and
        /// the extended fields keep their values.
        /// </summary>
        public virtual bool IsExtendedConfigurationAllowed
        {
            get
            {
                CheckDisposed();
                return _isExtendedConfigurationAllowed;
            }
            set
            {
                CheckDisposed();
                if (IsExtendedConfigurationAllowed != value)
                {
                    _isExtendedConfigurationAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("IsExtendedConfigurationAllowed"));
                }
            }
        }
        /// <summary>
        /// Starts true, like UseStandardConfiguration, so both configurations are marked in use
        /// until a caller changes one.
        /// </summary>
        public virtual bool UseExtendedConfiguration
        {
            get
            {
                CheckDisposed();
                return _useExtendedConfiguration;
            }
            set
            {
                CheckDisposed();
                if (UseExtendedConfiguration != value)
                {
                    _useExtendedConfiguration = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("UseExtendedConfiguration"));
                }
            }
        }
        /// <summary>
        /// Same content-based string comparison as StandardConfigurationServer; starts null.
        /// </summary>
        public virtual string ExtendedConfigurationServer
        {
            get
            {
                CheckDisposed();
                return _extendedConfigurationServer;
            }
            set
            {
                CheckDisposed();
                if (ExtendedConfigurationServer != value)
                {
                    _extendedConfigurationServer = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExtendedConfigurationServer"));
                }
            }
        }
        public virtual bool ExtendedConfigurationUseSecuredProtocol
        {
            get
            {
                CheckDisposed();
                return _extendedConfigurationUseSecuredProtocol;
            }
            set
            {
                CheckDisposed();
                if (ExtendedConfigurationUseSecuredProtocol != value)
                {
                    _extendedConfigurationUseSecuredProtocol = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExtendedConfigurationUseSecuredProtocol"));
                }
            }
        }
        /// <summary>
        /// Same unchecked int handling as the standard port; starts at zero.
        /// </summary>
        public virtual int ExtendedConfigurationPortNumber
        {
            get
            {
                CheckDisposed();
                return _extendedConfigurationPortNumber;
            }
            set
            {
                CheckDisposed();
                if (ExtendedConfigurationPortNumber != value)
                {
                    _extendedConfigurationPortNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExtendedConfigurationPortNumber"));
                }
            }
        }
        /// <summary>
        /// Starts at 30, matching the standard timeout default.
        /// </summary>
        public virtual int ExtendedConfigurationTimeoutInSeconds
        {
            get
            {
                CheckDisposed();
                return _extendedConfigurationTimeoutInSeconds;
            }
            set
            {
                CheckDisposed();
                if (ExtendedConfigurationTimeoutInSeconds != value)
                {
                    _extendedConfigurationTimeoutInSeconds = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExtendedConfigurationTimeoutInSeconds"));
                }
            }
        }

        /// <summary>
        /// Reference comparison as for the standard services array. Replacing the array raises the
        /// event, mutating its elements does not.
        /// </summary>
        public virtual OnLineService[] ExtendedConfigurationOnLineServices
        {
            get
            {
                CheckDisposed();
                return _extendedConfigurationOnLineServices;
            }
            set
            {
                CheckDisposed();
                if (ExtendedConfigurationOnLineServices != value)
                {
                    _extendedConfigurationOnLineServices = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExtendedConfigurationOnLineServices"));
                }
            }
        }

        /// <summary>
        /// Holds label text for the client short name field. It is stored and notified the same way
        /// as the values themselves.
        /// </summary>
        public virtual string ClientShortNameLabel
        {
            get
            {
                CheckDisposed();
                return _clientShortNameLabel;
            }
            set
            {
                CheckDisposed();
                if (ClientShortNameLabel != value)
                {
                    _clientShortNameLabel = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ClientShortNameLabel"));
                }
            }
        }
        public virtual string ClientShortName
        {
            get
            {
                CheckDisposed();
                return _clientShortName;
            }
            set
            {
                CheckDisposed();
                if (ClientShortName != value)
                {
                    _clientShortName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ClientShortName"));
                }
            }
        }
        public virtual string ClientUserShortName
        {
            get
            {
                CheckDisposed();
                return _clientUserShortName;
            }
            set
            {
                CheckDisposed();
                if (ClientUserShortName != value)
                {
                    _clientUserShortName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ClientUserShortName"));
                }
            }
        }
        /// <summary>
        /// Kept as an ordinary string field. It is returned by the getter and announced through
        /// PropertyChanged like every other property.
        /// </summary>
        public virtual string ClientUserPassword
        {
            get
            {
                CheckDisposed();
                return _clientUserPassword;
            }
            set
            {
                CheckDisposed();
                if (ClientUserPassword != value)
                {
                    _clientUserPassword = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ClientUserPassword"));
                }
            }
        }

        public virtual string PointOfSaleShortName
        {
            get
            {
                CheckDisposed();
                return _pointOfSaleShortName;
            }
            set
            {
                CheckDisposed();
                if (PointOfSaleShortName != value)
                {
                    _pointOfSaleShortName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PointOfSaleShortName"));
                }
            }
        }

        /// <summary>
        /// Starts false. The reader-type and port properties below keep their values whether or not
        /// this flag is set.
        /// </summary>
        public virtual bool UseKeyLogin
        {
            get
            {
                CheckDisposed();
                return _useKeyLogin;
            }
            set
            {
                CheckDisposed();
                if (UseKeyLogin != value)
                {
                    _useKeyLogin = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("UseKeyLogin"));
                }
            }
        }
        /// <summary>
        /// Array of selectable reader types. Changes are detected by array reference only, so
        /// replacing the array raises the event, while editing its entries does not.
        /// </summary>
        public virtual OneToOneRelationStruct[] AvailableKeyLoginReaderTypes
        {
            get
            {
                CheckDisposed();
                return _availableKeyLoginReaderTypes;
            }
            set
            {
                CheckDisposed();
                if (AvailableKeyLoginReaderTypes != value)
                {
                    _availableKeyLoginReaderTypes = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("AvailableKeyLoginReaderTypes"));
                }
            }
        }
        /// <summary>
        /// Change detection looks only at RelatedObject, compared by reference identity because
        /// both sides are cast to object, which bypasses any overloaded equality. If the incoming
        /// value carries the same RelatedObject instance as the stored one, the setter keeps the
        /// old value and raises nothing, even when the value's other members differ.
        /// </summary>
        public virtual OneToOneRelationStruct KeyLoginReaderType
        {
            get
            {
                CheckDisposed();
                return _keyLoginReaderType;
            }
            set
            {
                CheckDisposed();
                if ((object)KeyLoginReaderType.RelatedObject != (object)value.RelatedObject)
                {
                    _keyLoginReaderType = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("KeyLoginReaderType"));
                }
            }
        }
        /// <summary>
        /// Same reference-only comparison as AvailableKeyLoginReaderTypes.
        /// </summary>
        public virtual OneToOneRelationStruct[] AvailableKeyLoginPorts
        {
            get
            {
                CheckDisposed();
                return _availableKeyLoginPorts;
            }
            set
            {
                CheckDisposed();
                if (AvailableKeyLoginPorts != value)
                {
                    _availableKeyLoginPorts = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("AvailableKeyLoginPorts"));
                }
            }
        }
        /// <summary>
        /// Same rule as KeyLoginReaderType: a new value is stored only when its RelatedObject is a
        /// different instance from the current one.
        /// </summary>
        public virtual OneToOneRelationStruct KeyLoginPort
        {
            get
            {
                CheckDisposed();
                return _keyLoginPort;
            }
            set
            {
                CheckDisposed();
                if ((object)KeyLoginPort.RelatedObject != (object)value.RelatedObject)
                {
                    _keyLoginPort = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("KeyLoginPort"));
                }
            }
        }
        /// <summary>
        /// Enum comparison is by value. Asking to focus the control that is already recorded raises
        /// no event, so a view relying on the event will not re-apply focus.
        /// </summary>
        public virtual Controls4OnLineConfigurationWindowEnum FocusedControl
        {
            get
            {
                CheckDisposed();
                return _focusedControl;
            }
            set
            {
                CheckDisposed();
                if (FocusedControl != value)
                {
                    _focusedControl = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FocusedControl"));
                }
            }
        }

        #endregion Properties

        #region Methodes

        /// <summary>
        /// Returns string.Empty for any argument, including null, without reading it. It is virtual
        /// so a derived manager can build a real address.
        /// </summary>
        public virtual string GetOnLineServiceFullAddress(OnLineService onLineService)
        {
            CheckDisposed();
            return string.Empty;
        }
        /// <summary>
        /// Reports AllIsOK for every argument, including null; the argument is never inspected.
        /// </summary>
        public virtual OnLineServiceValidityEnum IsOnLineServiceValid(OnLineService onLineService)
        {
            CheckDisposed();
            return OnLineServiceValidityEnum.AllIsOK;
        }
        /// <summary>
        /// Reports AllIsOK without examining either configuration, the credentials or the key-login
        /// choices.
        /// </summary>
        public virtual OnLineConfigurationValidityEnum IsOnLineConfigurationValid()
        {
            CheckDisposed();
            return OnLineConfigurationValidityEnum.AllIsOK;
        }

        /// <summary>
        /// Shared guard for every member. It throws using the runtime type name, so a derived
        /// manager reports its own class name rather than this one.
        /// </summary>
        private void CheckDisposed()
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }
        #endregion Methodes

        #region InternalVariables
        /// <summary>
        /// Reference and value fields without initializers start as null, false or zero. The
        /// standard server is therefore null and its port zero until set.
        /// </summary>
        private string _standardConfigurationServer;
        private bool _standardConfigurationUseSecuredProtocol;
        private int _standardConfigurationPortNumber;
        /// <summary>
        /// Only the use flags, the extended-allowed flag and both timeouts have explicit
        /// non-default initial values.
        /// </summary>
        private bool _useStandardConfiguration = true;
        /// <summary>
        /// Initial timeout of 30 seconds for the standard configuration.
        /// </summary>
        private int _standardConfigurationTimeoutInSeconds = 30;
        private OnLineService[] _standardConfigurationOnLineServices;
        private string _extendedConfigurationServer;
        private bool _extendedConfigurationUseSecuredProtocol;
        private int _extendedConfigurationPortNumber;
        /// <summary>
        /// Extended configuration starts both allowed and in use.
        /// </summary>
        private bool _isExtendedConfigurationAllowed = true;
        private bool _useExtendedConfiguration = true;
        /// <summary>
        /// Initial timeout of 30 seconds for the extended configuration, the same as the standard
        /// one.
        /// </summary>
        private int _extendedConfigurationTimeoutInSeconds = 30;
        private OnLineService[] _extendedConfigurationOnLineServices;
        private string _clientShortNameLabel;
        private string _clientShortName;
        private string _clientUserShortName;
        private string _clientUserPassword;
        private string _pointOfSaleShortName;

        private bool _useKeyLogin;
        private OneToOneRelationStruct[] _availableKeyLoginReaderTypes;
        /// <summary>
        /// Starts as the type's default value. Its RelatedObject is what the setter compares on the
        /// first assignment.
        /// </summary>
        private OneToOneRelationStruct _keyLoginReaderType;
        private OneToOneRelationStruct[] _availableKeyLoginPorts;
        /// <summary>
        /// Starts as the type's default value, like _keyLoginReaderType.
        /// </summary>
        private OneToOneRelationStruct _keyLoginPort;
        /// <summary>
        /// Starts at the enum's zero value until a caller sets a control.
        /// </summary>
        private Controls4OnLineConfigurationWindowEnum _focusedControl;
        #endregion InternalVariables
    }
}
