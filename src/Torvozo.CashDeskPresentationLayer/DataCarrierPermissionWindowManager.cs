/*
 * Holds the state of the data carrier permission window as properties that a view can bind to. The
 * application layer pushes in lists, bounds and labels, and the user's choices come back as
 * selected customers, price category, products, units, dates, prices and credits, plus which
 * controls are enabled and visible. Every getter and setter first checks the inherited Disposed
 * flag and throws ObjectDisposedException, so no state can be read or written after disposal. Each
 * setter stores into its private field and calls the inherited OnPropertyChanged with the
 * property's name. Selection setters raise that event on every assignment, while all other setters
 * raise it only when the value differs. The constructor fills the inherited title and definition
 * members from localized text and a bundled icon and image, and Dispose releases those two
 * graphics.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// presents Windows Form in CashDesk data carrier permission window 
    /// User Interface independent
    /// </summary>
    public class DataCarrierPermissionWindowManager : SecondaryWindowManager, IDataCarrierPermissionWindowManager
    {    
        /// <summary>
        /// Domain number passed to every text lookup made by FindMessage; together with a
        /// LocalizationEnum value it picks one entry from the localization store.
        /// </summary>
        const int _cLocalizationDomain = 8;

        /// <summary>
        /// Resolves a window text by passing the enum's integer value as the text number, so
        /// TitleText asks for number 0 and DefinitionText for number 1 within domain
        /// _cLocalizationDomain.
        /// </summary>
        static string FindMessage(LocalizationEnum localizationNumber)
        {
            // Both the domain and the text number are plain ints here, and the looked-up string is
            // returned as is; this method adds no fallback of its own if the lookup yields
            // nothing.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
    
        /// <summary>
        /// Icon and image are loaded from the same resource key when the object is created; field
        /// initializers run before the constructor body, so both are ready when the constructor
        /// assigns them to TitleIcon and DefinitionImage.
        /// </summary>
        Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Ticket-View");
        /// <summary>
        /// This instance owns both graphics: Dispose(true) disposes them, so any other holder of
        /// these references is left with disposed objects once the manager is disposed.
        /// </summary>
        Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Ticket-View");

        /// <summary>
        /// Each list field is paired with a selected field; this class never checks that the
        /// selected entry is one of the list's entries, so that consistency is left to whoever sets
        /// them.
        /// </summary>
        OneToOneRelationStruct[] _b2cCustomers;
        OneToOneRelationStruct _selectedB2CCustomer;
        OneToOneRelationStruct[] _b2bCustomers;
        OneToOneRelationStruct _selectedB2BCustomer;
        OneToOneRelationStruct[] _priceCategories;
        OneToOneRelationStruct _selectedPriceCategory;

        /// <summary>
        /// Reloading group: a product list with its selection, and an integer unit with min and max
        /// bounds; the setters store the unit as given without clamping it to the bounds, so any
        /// range check happens outside this class.
        /// </summary>
        OneToOneRelationStruct[] _reloadingProducts;
        OneToOneRelationStruct _selectedReloadingProduct;
        /// <summary>
        /// The int fields start at zero, so until the application layer sends bounds the reloading
        /// range is 0 to 0 and the unit is 0.
        /// </summary>
        int _minReloadingUnit;
        int _maxReloadingUnit;
        int _reloadingUnit;

        /// <summary>
        /// Paylater group: product list and selection, plus two date values, time over and time
        /// reload, each with its own min and max bound.
        /// </summary>
        OneToOneRelationStruct[] _paylaterProducts;
        OneToOneRelationStruct _selectedPaylaterProduct;
        /// <summary>
        /// Each DateTime.Now initializer is evaluated separately in declaration order, so until
        /// real bounds arrive min, max and value all hold roughly the moment of construction, a
        /// range only a few ticks wide.
        /// </summary>
        DateTime _minPaylaterTimeOver = DateTime.Now;        // To avoid "DateTime.MinValue" because MinDate.Value causes an exception
        DateTime _maxPaylaterTimeOver = DateTime.Now;        // To avoid "DateTime.MaxValue" because MaxDate.Value causes an exception
        DateTime _paylaterTimeOver = DateTime.Now;
        DateTime _minPaylaterTimeReload = DateTime.Now;      // To avoid "DateTime.MinValue" because MinDate.Value causes an exception
        DateTime _maxPaylaterTimeReload = DateTime.Now;      // To avoid "DateTime.MaxValue" because MaxDate.Value causes an exception
        DateTime _paylaterTimeReload = DateTime.Now;
        /// <summary>
        /// Start date follows the same min, max and value pattern as the paylater dates; the end
        /// date is held only as display text in _endDateLabel, not as a DateTime.
        /// </summary>
        DateTime _minStartDate = DateTime.Now;               // To avoid "DateTime.MinValue" because MinDate.Value causes an exception
        DateTime _maxStartDate = DateTime.Now;               // To avoid "DateTime.MaxValue" because MaxDate.Value causes an exception
        DateTime _startDate = DateTime.Now;
        /// <summary>
        /// Labels start as string.Empty rather than null, so a view reading them before the
        /// application layer sends text gets an empty string.
        /// </summary>
        string _endDateLabel = string.Empty;

        /// <summary>
        /// Cancellation price uses decimal, so the change check in its setters compares numeric
        /// value: 5.0m and 5.00m count as equal and assigning one over the other raises no event
        /// and keeps the old scale.
        /// </summary>
        decimal _minCancellationPrice;
        decimal _maxCancellationPrice;
        decimal _cancellationPrice;
        string _cancellationPriceLabel = string.Empty;

        /// <summary>
        /// Refund group mirrors reloading: product list and selection, an integer credit with min
        /// and max, and a label supplied from the application layer.
        /// </summary>
        OneToOneRelationStruct[] _refundProducts;
        OneToOneRelationStruct _selectedRefundProduct;
        int _minRefundCredit;
        int _maxRefundCredit;
        int _refundCredit;
        string _refundCreditLabel = string.Empty;

        /// <summary>
        /// Two values of the same enum type, one for enabled and one for visible controls; both
        /// start at the enum's default value of zero until the application layer sets them.
        /// </summary>
        Controls4DataCarrierPermissionWindowEnum _enabledControls;
        Controls4DataCarrierPermissionWindowEnum _visibleControls;
        
        /// <summary>
        /// Constructor of Data Carrier Permission Presentation Layer
        /// </summary>
        public DataCarrierPermissionWindowManager()
        {
            // Size, title and definition members are inherited; setting them here gives every
            // instance the small secondary window size and the same title, icon and description
            // before any property is pushed in.
            Size = PresentationLayerHelper.cSecondaryWindowSmallSize;
            TitleIcon = _defaultIcon;
            // Title and definition texts are fetched once here, so these inherited members keep
            // the strings returned at construction; this class does not look them up again later.
            TitleText = FindMessage(LocalizationEnum.TitleText);
            DefinitionImage = _defaultImage;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
       }

        /*****************************************************************/
        /* Public properties
        /*****************************************************************/

        /// <value>
        /// List of b2c customers sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] B2CCustomers
        {
            // Getter and setter both check Disposed first; the ObjectDisposedException carries
            // GetType().Name, which is the runtime type, so a subclass instance reports the
            // subclass's name.
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Returns the stored array itself, so a caller changing its elements changes what
                // this manager holds without raising any notification.
                return _b2cCustomers;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Arrays are compared by reference here, so assigning a new array with the same
                // entries raises PropertyChanged, while changing elements of the current array and
                // assigning it again raises nothing; replace the array to notify listeners.
                if (_b2cCustomers != value)
                {
                    _b2cCustomers = value;
                    // The event argument names the property with a string literal, so renaming the
                    // property without this string leaves any listener that matches on the name
                    // waiting for a name that is no longer raised.
                    OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomers"));
                }
            }
        }

        /// <value>
        /// Selected b2c customer selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedB2CCustomer
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedB2CCustomer;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Unlike the list setters there is no equality check, so assigning the same
                // selection again still raises PropertyChanged.
                _selectedB2CCustomer = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedB2CCustomer"));
            }
        }

        /// <value>
        /// List of b2b customers sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] B2BCustomers
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _b2bCustomers;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Same reference comparison as B2CCustomers: only a different array instance, or a
                // switch between null and an array, triggers the notification.
                if (_b2bCustomers != value)
                {
                    _b2bCustomers = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomers"));
                }
            }
        }

        /// <value>
        /// Selected b2b customer selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedB2BCustomer
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedB2BCustomer;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Raises on every assignment, also when the selected customer does not change.
                _selectedB2BCustomer = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedB2BCustomer"));
            }
        }

        /// <value>
        /// List of priceCategories customers sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] PriceCategories
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _priceCategories;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Assigning null after a list was set counts as a change, so listeners are
                // notified and then read a null list from the getter.
                if (_priceCategories != value)
                {
                    _priceCategories = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PriceCategories"));
                }
            }
        }

        /// <value>
        /// Selected priceCategories customer selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedPriceCategory
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedPriceCategory;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // No comparison before the event, so re-selecting the current price category still
                // notifies listeners.
                _selectedPriceCategory = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedPriceCategory"));
            }
        }

        /// <value>
        /// List of reloading products sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] ReloadingProducts
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _reloadingProducts;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Reference comparison as in the other list setters; two separately built arrays
                // are always treated as different.
                if (_reloadingProducts != value)
                {
                    _reloadingProducts = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ReloadingProducts"));
                }
            }
        }

        /// <value>
        /// Selected reloading product selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedReloadingProduct
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedReloadingProduct;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Raised on every assignment, so a listener reacting to the selected reloading
                // product runs again even when the product is the same.
                _selectedReloadingProduct = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedReloadingProduct"));
            }
        }

        /// <value>
        /// Min. value for reloading unit sent from application layer.
        /// </value>
        public virtual int MinReloadingUnit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minReloadingUnit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // No check against MaxReloadingUnit or ReloadingUnit: a minimum of 10 with a
                // maximum of 5 is stored exactly as given.
                if (_minReloadingUnit != value)
                {
                    _minReloadingUnit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinReloadingUnit"));
                }
            }
        }

        /// <value>
        /// Max. value for reloading unit sent from application layer.
        /// </value>
        public virtual int MaxReloadingUnit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxReloadingUnit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // The maximum is stored independently of the minimum and the current unit; the
                // unit is not pulled back into range when the bounds change.
                if (_maxReloadingUnit != value)
                {
                    _maxReloadingUnit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxReloadingUnit"));
                }
            }
        }

        /// <value>
        /// Reloading unit set by user.
        /// </value>
        public virtual int ReloadingUnit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _reloadingUnit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Integer comparison: assigning 3 when the field already holds 3 raises nothing,
                // assigning 4 raises ReloadingUnit once.
                if (_reloadingUnit != value)
                {
                    _reloadingUnit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ReloadingUnit"));
                }
            }
        }

        /// <value>
        /// List of paylater products sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] PaylaterProducts
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _paylaterProducts;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Paylater products use the same reference comparison, so only a new array
                // instance or null notifies listeners.
                if (_paylaterProducts != value)
                {
                    _paylaterProducts = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PaylaterProducts"));
                }
            }
        }

        /// <value>
        /// Selected paylater product selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedPaylaterProduct
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedPaylaterProduct;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Raised on every assignment, matching the other selection setters.
                _selectedPaylaterProduct = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedPaylaterProduct"));
            }
        }

        /// <value>
        /// Min. value for paylater time over sent from application layer.
        /// </value>
        public virtual DateTime MinPaylaterTimeOver
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minPaylaterTimeOver;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // DateTime comparison uses ticks only and ignores Kind, so assigning a value with
                // the same ticks but a different Kind is treated as unchanged and the field keeps
                // its old Kind.
                if (_minPaylaterTimeOver != value)
                {
                    _minPaylaterTimeOver = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinPaylaterTimeOver"));
                }
            }
        }

        /// <value>
        /// Max. value for paylater time over sent from application layer.
        /// </value>
        public virtual DateTime MaxPaylaterTimeOver
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxPaylaterTimeOver;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Stored without comparing to MinPaylaterTimeOver or PaylaterTimeOver; the class
                // keeps no ordering between the three values.
                if (_maxPaylaterTimeOver != value)
                {
                    _maxPaylaterTimeOver = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxPaylaterTimeOver"));
                }
            }
        }

        /// <value>
        /// Paylater time over set by user.
        /// </value>
        public virtual DateTime PaylaterTimeOver
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _paylaterTimeOver;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // The full timestamp is compared, so a value that differs from the stored one only
                // in its time of day still counts as a change and raises the event.
                if (_paylaterTimeOver != value)
                {
                    _paylaterTimeOver = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PaylaterTimeOver"));
                }
            }
        }

        /// <value>
        /// Min. value for paylater time reload sent from application layer.
        /// </value>
        public virtual DateTime MinPaylaterTimeReload
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minPaylaterTimeReload;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Same tick comparison as the time over bounds; each paylater bound raises its own
                // event name, independent of the other group.
                if (_minPaylaterTimeReload != value)
                {
                    _minPaylaterTimeReload = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinPaylaterTimeReload"));
                }
            }
        }

        /// <value>
        /// Max. value for paylater time reload sent from application layer.
        /// </value>
        public virtual DateTime MaxPaylaterTimeReload
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxPaylaterTimeReload;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Max bound for time reload, stored as given with no check against its min.
                if (_maxPaylaterTimeReload != value)
                {
                    _maxPaylaterTimeReload = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxPaylaterTimeReload"));
                }
            }
        }

        /// <value>
        /// Paylater time reload set by user.
        /// </value>
        public virtual DateTime PaylaterTimeReload
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _paylaterTimeReload;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Ticks are compared, so a new value equal to the stored one, for example set
                // again by a view after its own change, raises nothing.
                if (_paylaterTimeReload != value)
                {
                    _paylaterTimeReload = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PaylaterTimeReload"));
                }
            }
        }

        /// <value>
        /// Min. value for start date sent from application layer.
        /// </value>
        public virtual DateTime MinStartDate
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minStartDate;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Min start date; raising only on change means repeated pushes of the same bound
                // from the application layer cause no extra notifications.
                if (_minStartDate != value)
                {
                    _minStartDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinStartDate"));
                }
            }
        }

        /// <value>
        /// Max. value for start date sent from application layer.
        /// </value>
        public virtual DateTime MaxStartDate
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxStartDate;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Stored independently of MinStartDate and StartDate, so the bounds may cross
                // without an error here.
                if (_maxStartDate != value)
                {
                    _maxStartDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxStartDate"));
                }
            }
        }

        /// <value>
        /// Start date set by user.
        /// </value>
        public virtual DateTime StartDate
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _startDate;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Start date chosen by the user; the notification fires once per distinct tick
                // value.
                if (_startDate != value)
                {
                    _startDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("StartDate"));
                }
            }
        }

        /// <value>
        /// Label for end date sent from application layer.
        /// </value>
        public virtual string EndDateLabel
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _endDateLabel;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // String != compares content ordinally, so an equal string from another source
                // raises nothing, while changing from string.Empty to null does raise.
                if (_endDateLabel != value)
                {
                    _endDateLabel = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EndDateLabel"));
                }
            }
        }

        /// <value>
        /// Min. value for cancellation price sent from application layer.
        /// </value>
        public virtual decimal MinCancellationPrice
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minCancellationPrice;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Decimal comparison: a different scale alone (10.0m versus 10.00m) is not a
                // change.
                if (_minCancellationPrice != value)
                {
                    _minCancellationPrice = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinCancellationPrice"));
                }
            }
        }

        /// <value>
        /// Max. value for cancellation price sent from application layer.
        /// </value>
        public virtual decimal MaxCancellationPrice
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxCancellationPrice;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Max cancellation price is stored as given; no range check against the min or the
                // current price.
                if (_maxCancellationPrice != value)
                {
                    _maxCancellationPrice = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxCancellationPrice"));
                }
            }
        }

        /// <value>
        /// Cancellation price set by user.
        /// </value>
        public virtual decimal CancellationPrice
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _cancellationPrice;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Cancellation price entered by the user; a change only in trailing zeros raises
                // no event and the stored value keeps its earlier scale.
                if (_cancellationPrice != value)
                {
                    _cancellationPrice = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CancellationPrice"));
                }
            }
        }

        /// <value>
        /// Label for cancellation price sent from application layer.
        /// </value>
        public virtual string CancellationPriceLabel
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _cancellationPriceLabel;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Ordinal content comparison, case-sensitive, so a label differing only in letter
                // case counts as a change.
                if (_cancellationPriceLabel != value)
                {
                    _cancellationPriceLabel = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CancellationPriceLabel"));
                }
            }
        }

        /// <value>
        /// List of refund products sent from application layer.
        /// </value>
        public virtual OneToOneRelationStruct[] RefundProducts
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _refundProducts;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Refund products use reference comparison like the other lists;
                // mutate-and-reassign raises nothing.
                if (_refundProducts != value)
                {
                    _refundProducts = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RefundProducts"));
                }
            }
        }

        /// <value>
        /// Selected refund product selected by user.
        /// </value>
        public virtual OneToOneRelationStruct SelectedRefundProduct
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _selectedRefundProduct;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Raised on every assignment, also when the same refund product is chosen again.
                _selectedRefundProduct = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedRefundProduct"));
            }
        }

        /// <value>
        /// Min. value for refund credit sent from application layer.
        /// </value>
        public virtual int MinRefundCredit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _minRefundCredit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Min refund credit, stored without checking MaxRefundCredit or RefundCredit.
                if (_minRefundCredit != value)
                {
                    _minRefundCredit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MinRefundCredit"));
                }
            }
        }

        /// <value>
        /// Max. value for refund credit sent from application layer.
        /// </value>
        public virtual int MaxRefundCredit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _maxRefundCredit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Max refund credit, stored as given; the current RefundCredit is not adjusted
                // when the bounds move.
                if (_maxRefundCredit != value)
                {
                    _maxRefundCredit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MaxRefundCredit"));
                }
            }
        }

        /// <value>
        /// Refund credit set by user.
        /// </value>
        public virtual int RefundCredit
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _refundCredit;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Integer comparison; an unchanged credit raises nothing.
                if (_refundCredit != value)
                {
                    _refundCredit = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RefundCredit"));
                }
            }
        }

        /// <value>
        /// Label for refund credit sent from application layer.
        /// </value>
        public virtual string RefundCreditLabel
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _refundCreditLabel;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Label text compared by content, so an identical label pushed again stays silent.
                if (_refundCreditLabel != value)
                {
                    _refundCreditLabel = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RefundCreditLabel"));
                }
            }
        }

        /// <value>
        /// Enabled controls in Data Carrier Permission view.
        /// </value>
        public virtual Controls4DataCarrierPermissionWindowEnum EnabledControls
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _enabledControls;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // The enum is compared by its underlying numeric value, so any change in that
                // value raises EnabledControls once.
                if (_enabledControls != value)
                {
                    _enabledControls = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
                }
            }
        }

        /// <value>
        /// Visible controls in Data Carrier Permission view.
        /// </value>
        public virtual Controls4DataCarrierPermissionWindowEnum VisibleControls
        {
            get
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                return _visibleControls;
            }
            set
            {
                if (Disposed)
                {
                    throw new ObjectDisposedException(GetType().Name);
                }
                // Visible controls are tracked separately from enabled ones; changing one never
                // raises the other's event.
                if (_visibleControls != value)
                {
                    _visibleControls = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("VisibleControls"));
                }
            }
        }

        /*****************************************************************/
        /* Protected methds
        /*****************************************************************/

        /// <summary>
        /// Disposes the object and cleans up all resources.
        /// </summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Own resources are released only while Disposed is still false, so a repeated call
            // does not dispose the icon and image again; base.Dispose still runs on every call.
            if (!Disposed)
            {
                // When called with disposing false, as from a finalizer, the graphics are left
                // alone, since other managed objects may already have been finalized.
                if (disposing)
                {
                    _defaultIcon.Dispose();
                    _defaultImage.Dispose();
                }
            }

            // Base disposal runs after this class's cleanup, so inherited state is still intact
            // while the icon and image are released.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Member values double as text numbers in FindMessage; renumbering a member changes which
        /// localized string is displayed.
        /// </summary>
        enum LocalizationEnum
        {
            TitleText = 0,
            DefinitionText = 1,
        }

    }

}
