/*
 * Edits one Preference object on a property sheet spread over several tab pages. The constructor
 * first builds the designer controls. Outside design mode it then loads localized messages. It
 * stores the login, window manager and read-only flag, and gives three tab pages the sheet's
 * binding context. Next it pairs each mass-edition label with the control or controls it covers,
 * and ties each editor control to a Preference property found by name through reflection.
 * Assigning the Preference property moves the PropertyChanged subscription to the new object. It
 * also replays a change notice for every public property, so the sheet refreshes as though all
 * values had just changed.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;

using Torvozo.ConfiguratorPresentationLayer;

using TorvoZo.Windows.Forms;
using PropertySheetControl = Torvozo.Application.PropertySheetControl;

#endregion

namespace Torvozo.ConfiguratorApplication
{
    #region PropertySheetPreference Class

    #region PropertySheetPreference Class Definition

    internal partial class PropertySheetPreference : PropertySheetControl
    {
        #region Fields

        /// <summary>
        /// Domain number passed by FindMessage to the localized-text lookup, so every message read
        /// through FindMessage comes from the same domain.
        /// </summary>
        private const Int32 _cLocalizationDomain = 1;

        /// <summary>
        /// Login view kept from the constructor; the same object is also handed to the base class
        /// constructor.
        /// </summary>
        private readonly LoginView _login;
        /// <summary>
        /// These string-keyed tables map to OneToOneRelationStruct entries, one table per relation
        /// control. The fields are readonly, so each table can be cleared or refilled but never
        /// replaced by another instance.
        /// </summary>
        private readonly Dictionary<String, OneToOneRelationStruct> _owners = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _priceCategories = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _products = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _payments = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _b2bCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _actionPadsFavorite = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _actionPadsPayment = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _actionPadsCashDesk = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _actionPadsShiftHistory = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _actionPadsReport = new Dictionary<string, OneToOneRelationStruct>();
        /// <summary>
        /// The enum-keyed tables are created with an initial capacity of 2. That capacity is only a
        /// sizing hint; the dictionary still grows if more entries are added.
        /// </summary>
        private readonly Dictionary<BeginningOfTransactionActionEnum, OneToOneRelationStruct> _beginningOfTransactionActions = new Dictionary<BeginningOfTransactionActionEnum, OneToOneRelationStruct>(2);
        private readonly Dictionary<DayChangePreferenceEnum, OneToOneRelationStruct> _dayChangePreferences = new Dictionary<DayChangePreferenceEnum, OneToOneRelationStruct>(2);
        private readonly Dictionary<InvoiceDeliveryModeEnum, OneToOneRelationStruct> _invoiceDeliveryModes = new Dictionary<InvoiceDeliveryModeEnum, OneToOneRelationStruct>(2);

        /// <summary>
        /// Starts as Unknown until a settings level is assigned.
        /// </summary>
        private SettingsLevelEnum _level = SettingsLevelEnum.Unknown;
        /// <summary>
        /// Backing field for the Preference property. Assign it through the property so the
        /// PropertyChanged subscription is moved along with it.
        /// </summary>
        private Preference _preference;
        /// <summary>
        /// Starts true, before the sheet has been presented.
        /// </summary>
        private Boolean _firstPresentation = true;
        /// <summary>
        /// Defaults to true, so the parameterless constructor leaves the sheet read-only; the
        /// public constructor overwrites it from its argument.
        /// </summary>
        private Boolean _isReadOnly = true;
        /// <summary>
        /// Window manager supplied to the public constructor; it stays null when the protected
        /// constructor is used.
        /// </summary>
        private readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Defaults to false.
        /// </summary>
        private bool _saving;
        
        #endregion

        #region Designer Fields

        /// <summary>
        /// Designer-created container for components owned by this control.
        /// </summary>
        private IContainer components;
        private TabControl tabControl;
        private TabPage tabPageFeatures;
        private TableLayoutPanel tableLayoutPanel;
        private GroupBox groupBoxOwner;
        private MandatoryPanel mandatoryPanel;
        private OneToOneRelation oneToOneOwner;
        private Label labelOwner;
        private GroupBox groupBoxFavorites;
        private OneToOneRelation oneToOneProduct;
        private OneToOneRelation oneToOnePriceCategory;
        private MassEditionLabel massEditionProduct;
        private MassEditionLabel massEditionPriceCat;
        private GroupBox groupBoxValidityStartDate;
        private OneToOneRelation oneToOneDayChangePreference;
        private DateTimePicker dateTimePickerDayChangeTime;
        private CheckBox checkBoxDepot;
        private OneToOneRelation oneToOneBeginningOfTransactionAction;
        private MassEditionLabel massEditionBeginningOfTransactionAction;
        private MassEditionLabel massEditionDayChange;
        private MassEditionLabel massEditionDepot;
        private GroupBox groupBoxQuantity;
        private MassEditionLabel massEditionQtyValidation;
        private NumericBox numericBoxQuantityValidation;
        private GroupBox groupBoxTicketIssuing;
        private MassEditionLabel massEditionDuplicateTicket;
        private CheckBox checkBoxDuplicateTicket;
        private MassEditionLabel massEditionImmediateTicket;
        private CheckBox checkBoxImmediatTicket;
        private GroupBox groupBoxShift;
        private MassEditionLabel massEditionTurnoverDisplay;
        private CheckBox checkBoxTurnoverDisplay;
        private GroupBox groupBoxCancellation;
        private DateTimePicker dateTimePickerCancellationPeriod;
        private MassEditionLabel massEditionPeriod;
        private TabPage tabPageActionPads;
        private TableLayoutPanel tableLayoutPanelActionPads;
        private GroupBox groupBoxSecondaryActionPads;
        private OneToOneRelation oneToOnePadsPayment;
        private MassEditionLabel massEditionPadsPayment;
        private OneToOneRelation oneToOnePadsFavorite;
        private MassEditionLabel massEditionPadsFavorite;
        private GroupBox groupBoxMainActionPads;
        private OneToOneRelation oneToOnePadsShiftHistory;
        private MassEditionLabel massEditionPadsShiftHistory;
        private MassEditionLabel massEditionPadsCashDesk;
        private OneToOneRelation oneToOnePadsCashDesk;
        private TabPage tabPageDeliveryNote;
        private TableLayoutPanel tableLayoutInvoice;
        private GroupBox groupBoxSmallInvoice;
        private Label labelSInvoiceProduction;
        private Label labelSInvoiceDetail;
        private Label labelSInvoiceHeader;
        private TableLayoutPanel tableLayoutSProduction;
        private MassEditionLabel massEditionSAutomaticInvoice;
        private CheckBox checkBoxSAutomaticInvoice;
        private MassEditionLabel massEditionSNumberOfCopy;
        private Panel panelSNumberOfCopy;
        private NumericBox numericBoxSNumberOfCopy;
        private TableLayoutPanel tableLayoutSDetail;
        private MassEditionLabel massEditionSInvoiceKeyCardSerial;
        private CheckBox checkBoxSInvoiceShowOnCreditInformation;
        private MassEditionLabel massEditionSInvoiceShowOnCreditInformation;
        private CheckBox checkBoxSInvoiceKeyCardSerial;
        private TableLayoutPanel tableLayoutSHeader;
        private MassEditionLabel massEditionSCompany;
        private CheckBox checkBoxSCorporateName;
        private CheckBox checkBoxSCompanyAddress;
        private CheckBox checkBoxSTaxId;
        private MassEditionLabel massEditionSAddressee;
        private CheckBox checkBoxSAddressee;
        private CheckBox checkBoxSCompanyLogo;
        private CheckBox checkBoxSCompanySIRET;
        private GroupBox groupBoxInvoice;
        private Label labelInvoiceProduction;
        private Label labelInvoiceDetail;
        private Label labelInvoiceHeader;
        private TableLayoutPanel tableLayoutPanel2;
        private MassEditionLabel massEditionAutomaticInvoice;
        private MassEditionLabel massEditionNumberOfCopy;
        private CheckBox checkBoxAutomaticInvoice;
        private Panel panelNumberOfCopy;
        private NumericBox numericBoxNumberOfCopy;
        private TableLayoutPanel tableLayoutDetail;
        private MassEditionLabel massEditionInvoiceKeyCardSerial;
        private CheckBox checkBoxInvoiceShowOnCreditInformation;
        private MassEditionLabel massEditionInvoiceShowOnCreditInformation;
        private CheckBox checkBoxInvoiceKeyCardSerial;
        private TableLayoutPanel tableLayoutHeader;
        private MassEditionLabel massEditionCompany;
        private CheckBox checkBoxCorporateName;
        private CheckBox checkBoxCompanyAddress;
        private CheckBox checkBoxTaxId;
        private MassEditionLabel massEditionAddressee;
        private CheckBox checkBoxAddressee;
        private CheckBox checkBoxCompanyLogo;
        private CheckBox checkBoxCompanySIRET;
        private TabPage tabPageB2B;
        private TableLayoutPanel tableLayoutPanelB2B;
        private GroupBox groupBoxFavoritesB2B;
        private OneToOneRelation oneToOneB2BCustomer;
        private MassEditionLabel massEditionB2BCustomer;
        private CheckBox checkBoxSOverwrite;
        private CheckBox checkBoxOverwrite;
        private OneToOneRelation oneToOnePayment;
        private MassEditionLabel massEditionPayment;
        private GroupBox groupBoxRefund;
        private MassEditionLabel massEditionAutomaticRefund;
        private CheckBox checkBoxAutoRefund;
        private GroupBox groupBoxRideHistory;
        private DateTimePicker dateTimePickerStartRide;
        private MassEditionLabel massEditionRideStartDate;
        private OneToOneRelation oneToOneSDeliveryMode;
        private MassEditionLabel massEditionSDeliveryMode;
        private MassEditionLabel massEditionSConfirmation;
        private CheckBox checkBoxSConfirmation;
        private OneToOneRelation oneToOneDeliveryMode;
        private MassEditionLabel massEditionDeliveryMode;
        private MassEditionLabel massEditionConfirmation;
        private CheckBox checkBoxConfirmation;

        #endregion

        #region Constructor

        /// <summary>Parameters less constructor</summary>
        protected PropertySheetPreference()
        {
            // Builds the controls only. No messages are loaded and no control is mapped to a
            // property, and _login, _windowManagerOwner and _isReadOnly keep their field defaults.
            this.InitializeComponent();
        }

        /// <summary>Default constructor</summary>
        public PropertySheetPreference(IWindowManager windowManagerOwner, LoginView login, Boolean isReadOnly, Boolean allowNavigation)
            : base(login, PreferenceServiceManager.MyInstance, HelperClass.PreferencePadTypeDisplay)
        {
            // Must run first, because every following line dereferences designer-created controls
            // that are null until InitializeComponent has created them.
            this.InitializeComponent();
            // LoadMessages is skipped when DesignMode reports true, so the designer shows the
            // controls without localized text.
            if (!this.DesignMode)
            {
                this.LoadMessages();
            }
            // These fields are assigned only after LoadMessages has run, so LoadMessages cannot
            // rely on _login, _windowManagerOwner or _isReadOnly being set.
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            // Navigation between items is switched on or off from the constructor argument.
            this.AllowItemNavigation = allowNavigation;

            // Gives these three tab pages the sheet's own BindingContext. Data bindings on
            // controls inside them then use the same currency managers as bindings on the sheet,
            // instead of each page creating its own.
            this.tabPageFeatures.BindingContext = this.BindingContext;
            this.tabPageActionPads.BindingContext = this.BindingContext;
            this.tabPageB2B.BindingContext = this.BindingContext;

            // Each call passes a MassEditionLabel together with the control it belongs to. The
            // label is listed first and its control or controls second.
            this.SetLabelControls(this.massEditionPriceCat, this.oneToOnePriceCategory);
            this.SetLabelControls(this.massEditionPayment, this.oneToOnePayment);
            this.SetLabelControls(this.massEditionDepot, this.checkBoxDepot);
            this.SetLabelControls(this.massEditionBeginningOfTransactionAction, this.oneToOneBeginningOfTransactionAction);
            this.SetLabelControls(this.massEditionDayChange, this.oneToOneDayChangePreference);
            this.SetLabelControls(this.massEditionAutomaticRefund, this.checkBoxAutoRefund);
            this.SetLabelControls(this.massEditionQtyValidation, this.numericBoxQuantityValidation);
            this.SetLabelControls(this.massEditionImmediateTicket, this.checkBoxImmediatTicket);
            this.SetLabelControls(this.massEditionDuplicateTicket, this.checkBoxDuplicateTicket);
            this.SetLabelControls(this.massEditionTurnoverDisplay, this.checkBoxTurnoverDisplay);
            this.SetLabelControls(this.massEditionPeriod, this.dateTimePickerCancellationPeriod);
            this.SetLabelControls(this.massEditionRideStartDate, this.dateTimePickerStartRide);
            this.SetLabelControls(this.massEditionPadsCashDesk, this.oneToOnePadsCashDesk);
            this.SetLabelControls(this.massEditionPadsShiftHistory, this.oneToOnePadsShiftHistory);
            this.SetLabelControls(this.massEditionPadsFavorite, this.oneToOnePadsFavorite);
            this.SetLabelControls(this.massEditionPadsPayment, this.oneToOnePadsPayment);
            // The Control[] overload groups five company-information checkboxes under one label,
            // massEditionSCompany.
            this.SetLabelControls(this.massEditionSCompany, new Control[] { this.checkBoxSCorporateName, this.checkBoxSCompanyAddress, this.checkBoxSTaxId, this.checkBoxSCompanyLogo, this.checkBoxSCompanySIRET });
            // The S-prefixed calls cover the controls on the groupBoxSmallInvoice side of the
            // invoice tab; the unprefixed calls from massEditionCompany onward cover the
            // groupBoxInvoice side.
            this.SetLabelControls(this.massEditionSAddressee, this.checkBoxSAddressee);
            this.SetLabelControls(this.massEditionSInvoiceKeyCardSerial, this.checkBoxSInvoiceKeyCardSerial);
            this.SetLabelControls(this.massEditionSInvoiceShowOnCreditInformation, this.checkBoxSInvoiceShowOnCreditInformation);
            this.SetLabelControls(this.massEditionSAutomaticInvoice, this.checkBoxSAutomaticInvoice);
            this.SetLabelControls(this.massEditionSNumberOfCopy, this.numericBoxSNumberOfCopy);
            this.SetLabelControls(this.massEditionSConfirmation, this.checkBoxSConfirmation);
            this.SetLabelControls(this.massEditionSDeliveryMode, this.oneToOneSDeliveryMode);
            // Same five-checkbox grouping as above, for the unprefixed invoice controls under
            // massEditionCompany.
            this.SetLabelControls(this.massEditionCompany, new Control[] { this.checkBoxCorporateName, this.checkBoxCompanyAddress, this.checkBoxTaxId, this.checkBoxCompanyLogo, this.checkBoxCompanySIRET });
            this.SetLabelControls(this.massEditionAddressee, this.checkBoxAddressee);
            this.SetLabelControls(this.massEditionInvoiceKeyCardSerial, this.checkBoxInvoiceKeyCardSerial);
            this.SetLabelControls(this.massEditionInvoiceShowOnCreditInformation, this.checkBoxInvoiceShowOnCreditInformation);
            this.SetLabelControls(this.massEditionAutomaticInvoice, this.checkBoxAutomaticInvoice);
            this.SetLabelControls(this.massEditionNumberOfCopy, this.numericBoxNumberOfCopy);
            this.SetLabelControls(this.massEditionConfirmation, this.checkBoxConfirmation);
            this.SetLabelControls(this.massEditionDeliveryMode, this.oneToOneDeliveryMode);
            // Only one label pairing is made for the B2B tab: the customer relation control.
            this.SetLabelControls(this.massEditionB2BCustomer, this.oneToOneB2BCustomer);

            // Each editor control is tied to a Preference property looked up by its name string.
            // Type.GetProperty returns null when no public property has that name. Renaming a
            // Preference property therefore needs the matching string changed here, and the
            // compiler will not catch the mismatch.
            this.SetControlProperty(this.oneToOneOwner, typeof(Preference).GetProperty("OwnerId"));
            this.SetControlProperty(this.oneToOnePriceCategory, typeof(Preference).GetProperty("PriceCategoryId"));
            this.SetControlProperty(this.oneToOneProduct, typeof(Preference).GetProperty("ProductId"));
            this.SetControlProperty(this.oneToOnePayment, typeof(Preference).GetProperty("PaymentId"));
            this.SetControlProperty(this.checkBoxDepot, typeof(Preference).GetProperty("Depot"));
            // BeginningOfTransactionAction, DayChangePreference and the invoice delivery modes
            // below are enum-valued settings. The enum-keyed tables hold entries for their
            // relation controls.
            this.SetControlProperty(this.oneToOneBeginningOfTransactionAction, typeof(Preference).GetProperty("BeginningOfTransactionAction"));
            this.SetControlProperty(this.oneToOneDayChangePreference, typeof(Preference).GetProperty("DayChangePreference"));
            // The day-change time picker is mapped to DayChangeTime right after the
            // DayChangePreference selector it sits beside.
            this.SetControlProperty(this.dateTimePickerDayChangeTime, typeof(Preference).GetProperty("DayChangeTime"));
            this.SetControlProperty(this.checkBoxAutoRefund, typeof(Preference).GetProperty("AutoRefundByCash"));
            this.SetControlProperty(this.numericBoxQuantityValidation, typeof(Preference).GetProperty("QuantityValidation"));
            this.SetControlProperty(this.checkBoxImmediatTicket, typeof(Preference).GetProperty("ImmediatIssuing"));
            this.SetControlProperty(this.checkBoxDuplicateTicket, typeof(Preference).GetProperty("DuplicateTicket"));
            this.SetControlProperty(this.checkBoxTurnoverDisplay, typeof(Preference).GetProperty("TurnoverDisplay"));
            // Both date-time pickers here are mapped to Preference properties in the same way as
            // the checkboxes and relation controls.
            this.SetControlProperty(this.dateTimePickerCancellationPeriod, typeof(Preference).GetProperty("CancellationPeriod"));
            this.SetControlProperty(this.dateTimePickerStartRide, typeof(Preference).GetProperty("RideStartDate"));
            // The four action-pad relation controls map to the pad identifier properties named
            // here.
            this.SetControlProperty(this.oneToOnePadsCashDesk, typeof(Preference).GetProperty("CashDeskPadId"));
            this.SetControlProperty(this.oneToOnePadsShiftHistory, typeof(Preference).GetProperty("ShiftHistoryPadId"));
            this.SetControlProperty(this.oneToOnePadsFavorite, typeof(Preference).GetProperty("FavoritePadId"));
            this.SetControlProperty(this.oneToOnePadsPayment, typeof(Preference).GetProperty("PaymentPadId"));

            // Properties mapped to the groupBoxSmallInvoice side of the invoice tab, whose
            // controls carry the S prefix. Each one has a counterpart in the next block without
            // the S.
            this.SetControlProperty(this.checkBoxSCorporateName, typeof(Preference).GetProperty("SInvoiceCorporateName"));
            this.SetControlProperty(this.checkBoxSCompanyAddress, typeof(Preference).GetProperty("SInvoiceCompanyAddress"));
            this.SetControlProperty(this.checkBoxSTaxId, typeof(Preference).GetProperty("SInvoiceTaxId"));
            this.SetControlProperty(this.checkBoxSCompanyLogo, typeof(Preference).GetProperty("SInvoiceCompanyLogo"));
            this.SetControlProperty(this.checkBoxSCompanySIRET, typeof(Preference).GetProperty("SInvoiceCompanySIRET"));
            this.SetControlProperty(this.checkBoxSAddressee, typeof(Preference).GetProperty("SInvoiceAddressee"));
            // The overwrite-address checkboxes are mapped to properties but are not paired with a
            // mass-edition label above.
            this.SetControlProperty(this.checkBoxSOverwrite, typeof(Preference).GetProperty("SInvoiceOverwriteAddress"));
            this.SetControlProperty(this.checkBoxSInvoiceKeyCardSerial, typeof(Preference).GetProperty("SInvoiceKeycardSerial"));
            this.SetControlProperty(this.checkBoxSInvoiceShowOnCreditInformation, typeof(Preference).GetProperty("SInvoiceShowOnCreditInformation"));
            this.SetControlProperty(this.checkBoxSAutomaticInvoice, typeof(Preference).GetProperty("SAutomaticInvoice"));
            this.SetControlProperty(this.numericBoxSNumberOfCopy, typeof(Preference).GetProperty("SInvoiceQuantity"));
            this.SetControlProperty(this.checkBoxSConfirmation, typeof(Preference).GetProperty("SInvoiceConfirmation"));
            this.SetControlProperty(this.oneToOneSDeliveryMode, typeof(Preference).GetProperty("SInvoiceDeliveryMode"));

            // Properties mapped to the groupBoxInvoice side of the invoice tab; each mirrors an
            // S-prefixed mapping above.
            this.SetControlProperty(this.checkBoxCorporateName, typeof(Preference).GetProperty("InvoiceCorporateName"));
            this.SetControlProperty(this.checkBoxCompanyAddress, typeof(Preference).GetProperty("InvoiceCompanyAddress"));
            this.SetControlProperty(this.checkBoxTaxId, typeof(Preference).GetProperty("InvoiceTaxId"));
            this.SetControlProperty(this.checkBoxCompanyLogo, typeof(Preference).GetProperty("InvoiceCompanyLogo"));
            this.SetControlProperty(this.checkBoxCompanySIRET, typeof(Preference).GetProperty("InvoiceCompanySIRET"));
            this.SetControlProperty(this.checkBoxAddressee, typeof(Preference).GetProperty("InvoiceAddressee"));
            this.SetControlProperty(this.checkBoxOverwrite, typeof(Preference).GetProperty("InvoiceOverwriteAddress"));
            this.SetControlProperty(this.checkBoxInvoiceKeyCardSerial, typeof(Preference).GetProperty("InvoiceKeycardSerial"));
            this.SetControlProperty(this.checkBoxInvoiceShowOnCreditInformation, typeof(Preference).GetProperty("InvoiceShowOnCreditInformation"));
            this.SetControlProperty(this.checkBoxAutomaticInvoice, typeof(Preference).GetProperty("AutomaticInvoice"));
            this.SetControlProperty(this.numericBoxNumberOfCopy, typeof(Preference).GetProperty("InvoiceQuantity"));
            this.SetControlProperty(this.checkBoxConfirmation, typeof(Preference).GetProperty("InvoiceConfirmation"));
            this.SetControlProperty(this.oneToOneDeliveryMode, typeof(Preference).GetProperty("InvoiceDeliveryMode"));

            // The B2B customer relation is the only property mapped on the B2B tab.
            this.SetControlProperty(this.oneToOneB2BCustomer, typeof(Preference).GetProperty("B2bCustomerId"));
        }

        #endregion
        #region Private Methods

        /// <summary>
        /// Reads text from the LocalizedText singleton, using the MyLocalization.MdbFileName
        /// source, the fixed domain _cLocalizationDomain, and the enum value as message number. It
        /// is static, so it uses no instance state.
        /// </summary>
        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            // The LocalizationEnum value is cast to Int32 and used directly as the message number.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        #endregion
        #region Private Properties

        /// <summary>Preference multiplex at the property sheet level</summary>
        private Preference Preference
        {
            // Returns the current Preference, or null before one has been assigned or after null
            // has been assigned.
            get
            {
                return _preference;
            }
            // The steps run in this order: detach from the old object, store the new one, mirror
            // it into Tag, replay notices, attach, then refresh the day-change controls. Assigning
            // the same object again detaches and re-attaches it, so it ends up with exactly one
            // subscription.
            set
            {
                // Unsubscribing before the field changes stops the previous object from calling
                // this sheet's handler after it has been replaced. The getter still returns the
                // old object at this point.
                if (this.Preference != null)
                {
                    this.Preference.PropertyChanged -= new PropertyChangedEventHandler(Preference_PropertyChanged);
                }
                // The new value, which may be null, replaces the old one only after the old
                // handler has been removed.
                _preference = value;
                // Tag always mirrors the current Preference, including null when the sheet is
                // cleared.
                this.Tag = this.Preference;
                // When null is assigned, no notices are replayed and no handler is attached, so
                // the sheet stays detached.
                if (this.Preference != null)
                {
                    // GetProperties with no arguments lists the public properties of the
                    // Preference type. A synthetic PropertyChanged is sent for each name, so
                    // handler logic for every property runs once for the new object. For example,
                    // the handler receives "OwnerId", then "PriceCategoryId", and so on.
                    foreach (System.Reflection.PropertyInfo pp in typeof(Preference).GetProperties())
                    {
                        // The handler is called directly rather than through the event. Any
                        // PropertyChanged raised by the object during this replay does not reach
                        // the handler, because the subscription is only added on the next step.
                        this.Preference_PropertyChanged(this.Preference, new PropertyChangedEventArgs(pp.Name));
                    }
                    // Attached only after the replay, so later edits to this Preference reach the
                    // handler.
                    this.Preference.PropertyChanged += new PropertyChangedEventHandler(Preference_PropertyChanged);
                    // Runs the day-change selection handler once with EventArgs.Empty, so the
                    // controls that depend on the selected day-change preference match the newly
                    // loaded object.
                    this.oneToOneDayChangePreference_SelectedObjectChanged(this.oneToOneDayChangePreference, System.EventArgs.Empty);
                }
            }
        }

        #endregion
    }
    #endregion

    #endregion
}
