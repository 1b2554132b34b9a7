/*
 * Extends the shared login window manager with cash-desk state: selectable login modes, sale
 * profiles with an identifier and password, a required message, a details flag, and which login
 * controls are hidden, enabled or focused. Each property is a guarded field: reads and writes
 * throw ObjectDisposedException once Disposed is set. A write stores the value and raises
 * PropertyChanged with the property's name only when it differs from the current one. The
 * constructor sizes the window to the big login size. IsLoginValid here always answers AllIsOK,
 * and a derived class can override it.
 */
using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public class LoginWindowManager : Torvozo.PresentationLayer.LoginWindowManager, ILoginWindowManager
    {
        #region Attributes

        private OneToOneRelationStruct[] _availableSaleModes;
        private OneToOneRelationStruct _loginMode;
        private ListItem[] _availableSaleProfiles;
        /// <summary>
        /// The three strings start empty rather than null, so comparisons and binding see an empty
        /// text until a caller assigns one.
        /// </summary>
        private string _saleProfileId = String.Empty;
        private string _saleProfilePassword = String.Empty;
        private string _requiredMessage = String.Empty;
        private bool _allowDetails;
        /// <summary>
        /// These three control values start at the enum's zero value until assigned.
        /// </summary>
        private Controls4LoginWindowEnum _hiddenControls;
        private Controls4LoginWindowEnum _enabledControls;
        private Controls4LoginWindowEnum _focusedControl;

        #endregion

        #region Constructors

        public LoginWindowManager()
            : base()
        {
            // Runs after the base constructor, so this size replaces any size set there.
            this.Size = PresentationLayerHelper.cLoginWindowBigSize;
        }
        #endregion

        #region Properties

        public virtual OneToOneRelationStruct[] AvailableLoginModes
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _availableSaleModes;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Arrays compare by reference. Assigning a new array with identical entries still
                // raises AvailableLoginModes, while editing the current array in place raises
                // nothing.
                if (this.AvailableLoginModes != value)
                {
                    _availableSaleModes = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("AvailableLoginModes"));
                }
            }
        }
        public virtual OneToOneRelationStruct LoginMode
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _loginMode;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Only RelatedObject is compared. A new mode whose RelatedObject matches the
                // current one is ignored even if its other fields differ, and no event is raised.
                if (this.LoginMode.RelatedObject != value.RelatedObject)
                {
                    _loginMode = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("LoginMode"));
                }
            }
        }
        public virtual ListItem[] AvailableSaleProfiles
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _availableSaleProfiles;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // This uses the same reference comparison as AvailableLoginModes, so a fresh
                // ListItem array always counts as a change.
                if (this.AvailableSaleProfiles != value)
                {
                    _availableSaleProfiles = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("AvailableSaleProfiles"));
                }
            }
        }
        public virtual string SaleProfileId
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _saleProfileId;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // String != compares contents, so assigning an equal text, e.g. "42" over "42",
                // neither stores nor notifies.
                if (this.SaleProfileId != value)
                {
                    _saleProfileId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SaleProfileId"));
                }
            }
        }
        public virtual string SaleProfilePassword
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _saleProfilePassword;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Listeners get only the property name in the event and must read the new value
                // back through this getter.
                if (this.SaleProfilePassword != value)
                {
                    _saleProfilePassword = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SaleProfilePassword"));
                }
            }
        }
        public virtual string RequiredMessage
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _requiredMessage;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                if (this.RequiredMessage != value)
                {
                    _requiredMessage = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("RequiredMessage"));
                }
            }
        }
        public virtual bool AllowDetails
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _allowDetails;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // For bools the event fires only on a real flip, e.g. false to true.
                if (this.AllowDetails != value)
                {
                    _allowDetails = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("AllowDetails"));
                }
            }
        }
        public virtual Controls4LoginWindowEnum HiddenControls
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _hiddenControls;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Enum values compare by value, so setting the same combination again raises
                // nothing.
                if (HiddenControls != value)
                {
                    _hiddenControls = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("HiddenControls"));
                }
            }
        }
        public virtual Controls4LoginWindowEnum EnabledControls
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _enabledControls;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                if (this.EnabledControls != value)
                {
                    _enabledControls = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
                }
            }
        }
        public virtual Controls4LoginWindowEnum FocusedControl
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _focusedControl;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                if (this.FocusedControl != value)
                {
                    _focusedControl = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("FocusedControl"));
                }
            }
        }

        #endregion

        #region Public Methodes
        /// <summary>
        /// Returns AllIsOK without looking at the mode, profile or password. A derived class can
        /// override this virtual method to report other LoginValidityEnum values.
        /// </summary>
        public virtual LoginValidityEnum IsLoginValid()
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return LoginValidityEnum.AllIsOK;
        }
        #endregion
    }
}
