/*
 * A modal property sheet that edits one or more B2C customer records in a single window. The first
 * bound object is the one the controls edit. On save, the value of each enabled field is copied
 * from it onto every bound object, and each object is saved in turn. The sheet hooks its parent
 * form's FormClosing event, so an OK close is cancelled while the last save reported a failed
 * validation or the generic attribute values are invalid. The shared _displaySavingError flag
 * decides whether that cancelled close shows a message or runs validation again. In generic
 * management mode only the family and card fields are copied, and the generic displayer manager
 * supplies and validates the attributes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.AddOnCGL;
using Torvozo.Helpers;
using Torvozo.Helpers.PropertySheetState;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CRMServices;
using TorvoZo.Resources.CashDeskServices;
using Image = System.Drawing.Image;
using Point = System.Drawing.Point;

namespace Torvozo.CRMApplication
{
    #region Class PropertySheetB2CCustomer

    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {
        #region Constants, Variables, Enums

        #region Local definitions

        /// <summary>
        /// Domain number passed with every lookup in FindMessage, so all texts of this sheet come
        /// from the same localization domain.
        /// </summary>
        private const Int32 _cLocalizationDomain = 0;

        /// <summary>
        /// Returns the text for the given enum value by casting it to Int32 and reading it from the
        /// localization database named by MyLocalization.MdbFileName in domain
        /// _cLocalizationDomain.
        /// </summary>
        private string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        #endregion

        #region class variables

        /// <summary>
        /// Static field, so its value is shared by every instance of this sheet in the process, not
        /// kept per window.
        /// </summary>
        private static string _lastAffectedFamilyId;

        #endregion

        #region object variables

        /// <summary>
        /// Lookup tables of OneToOneRelationStruct entries, each keyed by a string; one dictionary
        /// per related list used by the relation controls below.
        /// </summary>
        private readonly Dictionary<String, OneToOneRelationStruct> _nationalities = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _b2bCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _b2cCustomerTypes = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _guaranteeDocumentTypes = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _headings = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _countries = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _filiationBonds = new Dictionary<string, OneToOneRelationStruct>();
        private readonly Dictionary<String, OneToOneRelationStruct> _families = new Dictionary<string, OneToOneRelationStruct>();
        /// <summary>
        /// Families kept in a list as well as in the _families dictionary, so an ordered sequence
        /// is available besides the keyed lookup.
        /// </summary>
        private readonly List<OneToOneRelationStruct> _familiesInList = new List<OneToOneRelationStruct>();
        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;
        /// <summary>
        /// Entry with a null value and empty text, used to represent no family.
        /// </summary>
        private readonly OneToOneRelationStruct _familyNone = new OneToOneRelationStruct((object)null, string.Empty);
        private bool _isGenericManagement;
        /// <summary>
        /// Bitmap loaded once per instance at 32 by 32 pixels when the sheet is constructed.
        /// </summary>
        private Image _photoCaptureImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Picture-New", 32, 32);
        private Torvozo.Application.GenericDisplayerControlManager _createdGenericDisplayerControlManager;
        private ControlGenericDisplayer _createdControlGenericDisplayer;
        /// <summary>
        /// Set while the family list is being rebuilt, so handlers can tell refresh-driven changes
        /// apart from user changes.
        /// </summary>
        private bool _refreshingFamilyList;
        /// <summary>
        /// Each refresh flag starts true so the matching tab is loaded the first time it is shown;
        /// SaveBoundObjects sets the four history flags back to true after saving.
        /// </summary>
        private bool _refreshCards = true;
        private bool _refreshGroups = true;
        private bool _refreshSaleHistory = true;
        private bool _refreshMilesHistory = true;
        private bool _refreshRideHistory = true;
        private bool _refreshOrderHistory = true;
        private bool _refreshFamily = true;
        /// <summary>
        /// Defaults to true, but the public constructor always overwrites it with its isReadOnly
        /// argument; the designer constructor leaves it true.
        /// </summary>
        private bool _isReadOnly = true;
        private bool _b2cHasFamily;
        /// <summary>
        /// Copied from the constructor; BindProperties uses it to show the select button only when
        /// the sheet was opened from the cash desk.
        /// </summary>
        private bool _calledBycashDesk;
        /// <summary>
        /// Captured once by the ParentChanged handler so FormClosing can be hooked and the form's
        /// DialogResult read during save and close.
        /// </summary>
        private Form _parentForm;
        /// <summary>
        /// Shared between SaveBoundObjects and ParentForm_FormClosing; when false, the next OK
        /// close is cancelled once without showing the validation message or revalidating, and the
        /// close handler then sets it to true.
        /// </summary>
        private bool _displaySavingError;
        /// <summary>
        /// Backing field of the B2CCustomer property; assign through the property so event
        /// subscriptions stay balanced.
        /// </summary>
        private BasicB2CCustomer _b2CCustomer;
        /// <summary>
        /// Hidden and disabled property sets for this window; save copies a field only when its
        /// control is Enabled.
        /// </summary>
        private AvailableProperties4B2CCustomerWindow _hiddenProperties;
        private AvailableProperties4B2CCustomerWindow _disabledProperties;

        #endregion

        #region Controls

        /// <summary>
        /// Designer container that owns the components created in InitializeComponent.
        /// </summary>
        private IContainer components;
        private TableLayoutPanel tableLayoutPanelFeatures;
        private TabControl tabControl;
        private TabPage tabPageFeatures;
        private GroupBox groupBoxMailing;
        private MassEditionLabel massEditionLabelHeading;
        private MassEditionLabel massEditionLabelMailingAllowed;
        private OneToOneRelation oneToOneRelationHeading;
        private CheckBox checkBoxMailingAllowed;
        private GroupBox groupBoxPhoto;
        private Button buttonCapture;
        private GroupBox groupBoxContactInformation;
        private MassEditionLabel massEditionLabelEMail;
        private MassEditionLabel massEditionLabelFax;
        private MassEditionLabel massEditionLabelMobilePhone;
        private MassEditionLabel massEditionLabelPhone;
        private TextBox textBoxFax;
        private TextBox textBoxEMail;
        private GroupBox groupBoxGeneralInformation;
        private TextBox textBoxExternalRef;
        private MassEditionLabel massEditionLabelExternalRef;
        private MassEditionLabel massEditionLabelInternalRef;
        private MassEditionLabel massEditionLabelB2CType;
        private OneToOneRelation oneToOneRelationB2CCustomerType;
        private GroupBox groupBoxPersonalInformation;
        private CheckBox checkBoxBirthDateUnknown;
        private MassEditionLabel massEditionLabelKind;
        private MassEditionLabel massEditionLabelNationality;
        private MassEditionLabel massEditionLabelBirthDate;
        private MassEditionLabel massEditionLabelFirstName;
        private MassEditionLabel massEditionLabelName;
        private MandatoryPanel mandatoryPanelName;
        private OneToOneRelation oneToOneRelationNationality;
        private DateTimePicker dateTimePickerBirthDate;
        private RadioButton radioButtonMale;
        private RadioButton radioButtonFemale;
        private GroupBox groupBoxAddress;
        private MassEditionLabel massEditionLabelCountry;
        private MassEditionLabel massEditionLabelTown;
        private MassEditionLabel massEditionLabelZipCode;
        private OneToOneRelation oneToOneRelationCountry;
        private CheckBox checkBoxBadAddress;
        private TextBox textBoxAddress4;
        private TextBox textBoxAddress3;
        private TextBox textBoxAddress2;
        private TextBox textBoxAddress1;
        private TabPage tabPageCards;
        private TabPage tabPageSaleHistory;
        private TabPage tabPageRideHistory;
        private TextBox textBoxMobilePhone;
        private TextBox textBoxPhone;
        private TextBox textBoxInternalRef;
        private TextBox textBoxName;
        private TextBox textBoxFirstName;
        private TextBox textBoxTown;
        private TextBox textBoxZipCode;
        /// <summary>
        /// Report viewers are registered with or removed from the touch screen extension in both
        /// normal and generic modes.
        /// </summary>
        private ReportViewerControl controlReportViewerRideHistory;
        private TabPage tabPageOrderHistory;
        private ReportViewerControl controlReportViewerOrderHistory;
        private ReportViewerControl controlReportViewerSaleHistory;
        /// <summary>
        /// Card list control; BindProperties also sets its own UseTouchScreenExtension flag besides
        /// registering it.
        /// </summary>
        private OneToNRelationCards oneToNRelationCards;
        private MassEditionLabel massEditionLabelAddress;
        private TabPage tabPageFamily;
        private OneToOneRelation oneToOneRelationFamily;
        private ReportViewerControl controlReportViewerFamily;
        private CheckBox checkBoxFamilyHead;
        private MassEditionLabel massEditionLabelFiliationBond;
        private MassEditionLabel massEditionLabelStatus;
        private MassEditionLabel massEditionLabelFamily;
        private OneToOneRelation oneToOneRelationFiliationBond;
        private TableLayoutPanel tableLayoutPanelFamily;
        private RadioButton radioButtonSeveralCards;
        private RadioButton radioButtonOneCard;
        private MassEditionLabel massEditionLabelComment;
        private TextBox textBoxComment;
        private Panel panelPhoto;
        private OneToOneRelation oneToOneRelationB2BCustomer;
        private MassEditionLabel massEditionLabelB2BCustomer;
        private TabPage tabPageMilesHistory;
        private ReportViewerControl controlReportViewerMilesHistory;
        private TabPage tabPageGroups;
        private TableLayoutPanel tableLayoutPanelGroup;
        private Panel panelGroupParents;
        private Label labelGroupParents;
        private Panel panelGroupChildren;
        private Label labelGroupChildren;
        /// <summary>
        /// Parent and child link lists are registered with the touch screen extension only in
        /// generic management mode.
        /// </summary>
        private OneToNRelationB2CCustomerLinks oneToNRelationB2CCustomerLinksParents;
        private OneToNRelationB2CCustomerLinks oneToNRelationB2CCustomerLinksChildren;
        private Button buttonSend;
        private TableLayoutPanel tableLayoutPanelMail;
        private TabPage tabPageGenericFeatures;
        private Panel panelFeatures;
        /// <summary>
        /// Shown only when the sheet was opened from the cash desk; visibility is set on every
        /// BindProperties call.
        /// </summary>
        private Button cmdSelect;
        private CheckBox checkBoxThirdPartMailing;
        private CheckBox checkBoxCommercialOffers;

        #endregion

        #endregion

        #region Constructors

        /// <summary>
        /// Used only by Deisgner view
        /// </summary>
        protected PropertySheetB2CCustomer()
        {
            // Builds only the designer controls; it skips the base arguments and the general
            // context setup that the public constructor performs.
            InitializeComponent();
        }

        /// <summary>
        /// Passes the login, the B2C customer service manager singleton and the B2C pad display
        /// type to the base sheet, then stores the owner and mode flags used later by binding, save
        /// and close handling.
        /// </summary>
        public PropertySheetB2CCustomer(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation, bool calledByCashDesk)
            : base(login,B2CCustomerServiceManager.MyInstance, HelperClass.B2CCustomerPadTypeDisplay)
        {
            // Creates the child controls first, so later setup and handlers can reach them.
            InitializeComponent();
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            _calledBycashDesk = calledByCashDesk;
            AllowItemNavigation = allowNavigation;
            // Called only after the login, owner, read-only, cash desk and navigation values have
            // been stored.
            InitializeGeneralContextOfUsing();
            // The parent form is not known at construction time, so FormClosing is hooked once the
            // control is placed in a parent.
            ParentChanged += PropertySheetB2CCustomer_ParentChanged;
        }

        /// <summary>
        /// Hooks FormClosing on the first form found; after that _parentForm is non-null and later
        /// parent changes do not subscribe again, which avoids duplicate handlers.
        /// </summary>
        private void PropertySheetB2CCustomer_ParentChanged(object sender, EventArgs e)
        {
            if (_parentForm == null)
            {
                // FindForm returns null while the control is not yet on a form; in that case the
                // field stays null and the next ParentChanged tries again.
                _parentForm = FindForm();
                if (_parentForm != null)
                {
                    _parentForm.FormClosing += ParentForm_FormClosing;
                }
            }
        }

        /// <summary>
        /// Lets a Cancel close through untouched; on an OK close, cancels the close while the last
        /// save failed validation or the generic values are invalid.
        /// </summary>
        private void ParentForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (_parentForm != null && _parentForm.DialogResult == DialogResult.Cancel)
            {
                return;
            }
            if (_parentForm != null && _parentForm.DialogResult == DialogResult.OK)
            {
                // SavingValidation is the value SaveBoundObjects stores on the working object; a
                // false Value means at least one bound customer failed to save.
                if (B2CCustomer != null && B2CCustomer.SavingValidation != null && B2CCustomer.SavingValidation.Value == false)
                {
                    // When the flag is false, the first cancelled close shows no message; the flag
                    // is then set, so a second OK attempt does show the validation view.
                    if (_displaySavingError)
                    {
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, B2CCustomer.SavingValidation);
                    }
                    _displaySavingError = true;
                    e.Cancel = true;
                    return;
                }
                if (_isGenericManagement && _createdGenericDisplayerControlManager != null)
                {
                    // With the flag false, resultSave is false and the close is cancelled without
                    // calling ValidateValues; with it true, the outcome depends on validating the
                    // generic values again.
                    var resultSave = _displaySavingError;
                    if (_displaySavingError)
                    {
                        resultSave = _createdGenericDisplayerControlManager.ValidateValues();
                    }
                    _displaySavingError = true;
                    e.Cancel = !resultSave;
                }
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Always true, so the window manager shows this sheet as a modal dialog.
        /// </summary>
        public override bool ShowAsModalDialog
        {
            get
            {
                return true;
            }
        }

        public override bool IsReadOnly
        {
            get
            {
                return _isReadOnly;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Picks the edited customer from the bound objects and makes it the working object. It
        /// then registers or removes touch pads for the controls that apply to the current mode and
        /// resets the family relation buttons.
        /// </summary>
        protected override void BindProperties()
        {
            // Only the first bound object is edited through the controls; the others receive its
            // values in SaveBoundObjects.
            if (boundObjects.Count > 0)
            {
                B2CCustomer = (BasicB2CCustomer)boundObjects[0];
            }
            else
            {
                B2CCustomer = null;
            }
            // WorkingObject and B2CCustomer refer to the same object, which is why FormClosing can
            // read SavingValidation through B2CCustomer after save writes it via WorkingObject.
            WorkingObject = B2CCustomer;

            if (_windowManagerOwner != null && _windowManagerOwner.UseTouchScreenExtension)
            {
                // In generic management the fixed feature controls are not registered; only the
                // parent and child link lists are.
                if (!_isGenericManagement)
                {
                    // The birth date gets the date-time pad, and text boxes get the keyboard pad;
                    // relation controls are added without an explicit pad.
                    TouchScreenExtension.Add(dateTimePickerBirthDate, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add(oneToOneRelationB2BCustomer);
                    TouchScreenExtension.Add(oneToOneRelationB2CCustomerType);
                    TouchScreenExtension.Add(oneToOneRelationCountry);
                    TouchScreenExtension.Add(oneToOneRelationHeading);
                    TouchScreenExtension.Add(oneToOneRelationNationality);
                    TouchScreenExtension.Add(textBoxComment, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxAddress1, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxAddress2, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxAddress3, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxAddress4, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxEMail, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxExternalRef, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxFax, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxFirstName, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxInternalRef, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxMobilePhone, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxName, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxPhone, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxTown, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxZipCode, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(oneToOneRelationFamily);
                    TouchScreenExtension.Add(oneToOneRelationFiliationBond);
                    TouchScreenExtension.Add(oneToNRelationCards);
                    // The card list also keeps its own flag, set here to match its registration.
                    oneToNRelationCards.UseTouchScreenExtension = true;
                }
                else
                {
                    TouchScreenExtension.Add(oneToNRelationB2CCustomerLinksParents);
                    TouchScreenExtension.Add(oneToNRelationB2CCustomerLinksChildren);
                }
                TouchScreenExtension.Add(controlReportViewerFamily);
                TouchScreenExtension.Add(controlReportViewerMilesHistory);
                TouchScreenExtension.Add(controlReportViewerOrderHistory);
                TouchScreenExtension.Add(controlReportViewerRideHistory);
                TouchScreenExtension.Add(controlReportViewerSaleHistory);
            }
            else
            {
                // Mirrors the registration branch, so switching the owner out of touch mode
                // removes every pad that branch added.
                if (!_isGenericManagement)
                {
                    TouchScreenExtension.Remove(dateTimePickerBirthDate);
                    TouchScreenExtension.Remove(oneToOneRelationB2BCustomer);
                    TouchScreenExtension.Remove(oneToOneRelationB2CCustomerType);
                    TouchScreenExtension.Remove(oneToOneRelationCountry);
                    TouchScreenExtension.Remove(oneToOneRelationHeading);
                    TouchScreenExtension.Remove(oneToOneRelationNationality);
                    TouchScreenExtension.Remove(textBoxComment);
                    TouchScreenExtension.Remove(textBoxAddress1);
                    TouchScreenExtension.Remove(textBoxAddress2);
                    TouchScreenExtension.Remove(textBoxAddress3);
                    TouchScreenExtension.Remove(textBoxAddress4);
                    TouchScreenExtension.Remove(textBoxEMail);
                    TouchScreenExtension.Remove(textBoxExternalRef);
                    TouchScreenExtension.Remove(textBoxFax);
                    TouchScreenExtension.Remove(textBoxFirstName);
                    TouchScreenExtension.Remove(textBoxInternalRef);
                    TouchScreenExtension.Remove(textBoxMobilePhone);
                    TouchScreenExtension.Remove(textBoxName);
                    TouchScreenExtension.Remove(textBoxPhone);
                    TouchScreenExtension.Remove(textBoxTown);
                    TouchScreenExtension.Remove(textBoxZipCode);
                    TouchScreenExtension.Remove(oneToOneRelationFamily);
                    TouchScreenExtension.Remove(oneToOneRelationFiliationBond);
                    TouchScreenExtension.Remove(oneToNRelationCards);
                    // Kept in step with the removal above, so the card list stops using touch mode
                    // as well.
                    oneToNRelationCards.UseTouchScreenExtension = false;
                }
                else
                {
                    TouchScreenExtension.Remove(oneToNRelationB2CCustomerLinksParents);
                    TouchScreenExtension.Remove(oneToNRelationB2CCustomerLinksChildren);
                }
                TouchScreenExtension.Remove(controlReportViewerFamily);
                TouchScreenExtension.Remove(controlReportViewerMilesHistory);
                TouchScreenExtension.Remove(controlReportViewerOrderHistory);
                TouchScreenExtension.Remove(controlReportViewerRideHistory);
                TouchScreenExtension.Remove(controlReportViewerSaleHistory);
            }
            // Resets the family relation's browse and edit images and makes both buttons visible
            // on every bind, whatever the touch mode.
            oneToOneRelationFamily.ResetButtonBrowseImage();
            oneToOneRelationFamily.ResetButtonEditImage();
            oneToOneRelationFamily.ButtonBrowseVisible = true;
            oneToOneRelationFamily.ButtonEditVisible = true;

            cmdSelect.Visible = _calledBycashDesk;
        }

        /// <summary>
        /// Puts focus on the name box when the features tab exists, otherwise on the generic
        /// displayer when it exists, otherwise on the sheet itself.
        /// </summary>
        public override void SetFocusOnFirstProperty()
        {
            if (tabControl.TabPages.Contains(tabPageFeatures))
            {
                textBoxName.Select();
                textBoxName.Focus();
            }
            else if (tabControl.TabPages.Contains(tabPageGenericFeatures) && _createdControlGenericDisplayer != null)
            {
                _createdControlGenericDisplayer.Select();
                _createdControlGenericDisplayer.Focus();
            }
            else
            {
                Select();
                Focus();
            }
        }

        /// <summary>
        /// Validates generic values when in generic mode, copies enabled fields from the edited
        /// customer onto each bound customer and saves each one. It then stores the last failing
        /// validation on the working object and triggers the tab refresh.
        /// </summary>
        public override void SaveBoundObjects()
        {
            // Nothing is bound, so there is nothing to validate or save.
            if (B2CCustomer == null)
            {
                return;
            }
            var isSaveOk = true;
            if (_isGenericManagement && _createdGenericDisplayerControlManager != null)
            {
                isSaveOk = _createdGenericDisplayerControlManager.ValidateValues();
                // On invalid generic values nothing is saved; the flag becomes false only when the
                // form is already closing with OK, so the closing handler cancels once without
                // revalidating.
                if (!isSaveOk)
                {
                    _displaySavingError = _parentForm == null || _parentForm.DialogResult != DialogResult.OK;
                    return;
                }
                // The generic attributes are assigned only to the edited customer, before the copy
                // loop, and are not copied onto the other bound customers.
                B2CCustomer.GenericAttributes = _createdGenericDisplayerControlManager.GetAttributeViews();
            }
            #region Feedback
            ValidationView savingValidation = null;
            BasicB2CCustomer workingOBJ = WorkingObject as BasicB2CCustomer;

            // The loop runs only when the working object is a BasicB2CCustomer and at least one
            // object is bound.
            if (workingOBJ != null && boundObjects.Count > 0)
            {
                foreach (BasicB2CCustomer item in boundObjects)
                {
                    // Card quantity is copied only when both radio buttons are enabled, since the
                    // two buttons together express that one value; Kind below follows the same
                    // rule.
                    if (radioButtonOneCard.Enabled && radioButtonSeveralCards.Enabled)
                    {
                        item.CardsQuantityAllowed = B2CCustomer.CardsQuantityAllowed;
                    }
                    if(checkBoxFamilyHead.Enabled)
                    {
                        item.FamilyHead = B2CCustomer.FamilyHead;
                    }
                    if (oneToOneRelationFamily.Enabled)
                    {
                        item.FamilyId = B2CCustomer.FamilyId;
                    }
                    if (oneToOneRelationFiliationBond.Enabled)
                    {
                        item.FiliationBondId = B2CCustomer.FiliationBondId;
                    }
                    // In generic management mode only the card and family fields above are copied;
                    // the fixed customer fields are left as they are on the other bound objects.
                    if (!_isGenericManagement)
                    {
                        if (textBoxAddress1.Enabled)
                        {
                            item.Address1 = B2CCustomer.Address1;
                        }
                        if (textBoxAddress2.Enabled)
                        {
                            item.Address2 = B2CCustomer.Address2;
                        }
                        if (textBoxAddress3.Enabled)
                        {
                            item.Address3 = B2CCustomer.Address3;
                        }
                        if (textBoxAddress4.Enabled)
                        {
                            item.Address4 = B2CCustomer.Address4;
                        }
                        if (oneToOneRelationB2BCustomer.Enabled)
                        {
                            item.B2BCustomerId = B2CCustomer.B2BCustomerId;
                        }
                        if (oneToOneRelationB2CCustomerType.Enabled)
                        {
                            item.B2CCustomerTypeId = B2CCustomer.B2CCustomerTypeId;
                        }
                        if (checkBoxBadAddress.Enabled)
                        {
                            item.BadAddress = B2CCustomer.BadAddress;
                        }
                        if (dateTimePickerBirthDate.Enabled)
                        {
                            item.BirthDate = B2CCustomer.BirthDate;
                        }
                        if (checkBoxBirthDateUnknown.Enabled)
                        {
                            item.BirthDateUnknown = B2CCustomer.BirthDateUnknown;
                        }
                        if (textBoxComment.Enabled)
                        {
                            item.Comment = B2CCustomer.Comment;
                        }
                        if (oneToOneRelationCountry.Enabled)
                        {
                            item.CountryId = B2CCustomer.CountryId;
                        }
                        if (textBoxEMail.Enabled)
                        {
                            item.EMail = B2CCustomer.EMail;
                        }
                        if (textBoxFax.Enabled)
                        {
                            item.FaxNumber = B2CCustomer.FaxNumber;
                        }
                        if (textBoxFirstName.Enabled)
                        {
                            item.FirstName = B2CCustomer.FirstName;
                        }
                        if (oneToOneRelationHeading.Enabled)
                        {
                            item.HeadingId = B2CCustomer.HeadingId;
                        }
                        if (radioButtonFemale.Enabled && radioButtonMale.Enabled)
                        {
                            item.Kind = B2CCustomer.Kind;
                        }
                        if (checkBoxMailingAllowed.Enabled)
                        {
                            item.MailingAllowed = B2CCustomer.MailingAllowed;
                        }
                        if (checkBoxThirdPartMailing.Enabled)
                        {
                            item.ThirdPartMailingAllowed = B2CCustomer.ThirdPartMailingAllowed;
                        }
                        if (checkBoxCommercialOffers.Enabled)
                        {
                            item.CommercialMailingAllowed = B2CCustomer.CommercialMailingAllowed;
                        }
                        if (textBoxMobilePhone.Enabled)
                        {
                            item.MobilePhoneNumber = B2CCustomer.MobilePhoneNumber;
                        }
                        if (textBoxName.Enabled)
                        {
                            item.LastName = B2CCustomer.LastName;
                        }
                        if (oneToOneRelationNationality.Enabled)
                        {
                            item.NationalityId = B2CCustomer.NationalityId;
                        }
                        if (textBoxPhone.Enabled)
                        {
                            item.PhoneNumber = B2CCustomer.PhoneNumber;
                        }
                        if (textBoxTown.Enabled)
                        {
                            item.Town = B2CCustomer.Town;
                        }
                        if (textBoxZipCode.Enabled)
                        {
                            item.ZipCode = B2CCustomer.ZipCode;
                        }
                    }
                    // Every bound object is saved, including the first one, which is also the
                    // source of the copied values.
                    item.Save();

                    // Keeps the validation of the last failing item; with three customers where
                    // the second fails and the third succeeds, the second one's validation is
                    // kept, and if both fail, the third one's.
                    if (item.SavingValidation != null && item.SavingValidation.Value == false)
                    {
                        savingValidation = item.SavingValidation;
                    }
                }
            }
            ((BasicB2CCustomer) WorkingObject).SavingValidation = savingValidation;
            // Written after every save that reaches this point, so the next OK close shows the
            // validation message if saving failed.
            _displaySavingError = _parentForm == null || _parentForm.DialogResult != DialogResult.OK || isSaveOk;
            #endregion Feedback
            // Flag used to force the refreshment of the lists when they will be selected
            _refreshSaleHistory = true;
            _refreshRideHistory = true;
            _refreshOrderHistory = true;
            _refreshMilesHistory = true;
            // Must be done inside SaveBoundObjects to force updates propagation to main window (for tabs and toolbar updates)
            tabControl_Selecting(this, new TabControlCancelEventArgs(tabControl.SelectedTab, tabControl.SelectedIndex, false, TabControlAction.Selecting));
        }

        #endregion

        #region tools
        /// <summary>
        /// Assigning a customer moves the PropertyChanged subscription from the old object to the
        /// new one, stores it in Tag and re-runs the specific context setup. It then raises one
        /// synthetic change so the sheet refreshes from the new object.
        /// </summary>
        private BasicB2CCustomer B2CCustomer
        {
            get
            {
                return _b2CCustomer;
            }
            set
            {
                // Unsubscribing from the previous customer stops changes made to it from still
                // updating this sheet.
                if (B2CCustomer != null)
                {
                    B2CCustomer.PropertyChanged -= B2CCustomer_PropertyChanged;
                }
                _b2CCustomer = value;
                // Tag exposes the current customer, or null, to code that holds only the control.
                Tag = B2CCustomer;
                // Runs after the field is set and before the refresh, so the context setup sees
                // the new customer.
                InitializeSpecificContextOfUsing();
                if (B2CCustomer != null)
                {
                    // "AllProperties" is passed as the property name so one handler call refreshes
                    // every field; it runs before the handler is subscribed, so it executes once.
                    B2CCustomer_PropertyChanged(B2CCustomer, new PropertyChangedEventArgs("AllProperties"));
                    B2CCustomer.PropertyChanged += B2CCustomer_PropertyChanged;
                }
            }
        }
        #endregion
    }

    #endregion
}
