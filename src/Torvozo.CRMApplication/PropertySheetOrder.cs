/*
 * Presents a single order as an editable property sheet that is hosted inside another window. The
 * public constructor sets fonts and toolbar images, loads messages, stores the login and the
 * read-only flag, and then calls LoadControls. LoadControls pairs labels and editors with Order
 * properties by reflection and fills each lookup list from OrderServiceManager into both its
 * relation control and an id-keyed dictionary. It also builds the two conformity-reason drop-down
 * menus and registers the tree view images. Assigning the Order property swaps the PropertyChanged
 * subscription, fetches hidden and disabled properties again for that order, and replays a change
 * notification for every Order property. _login must be set before LoadControls runs, because
 * every service call there passes it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Resources.CRMServices;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using Torvozo.Application;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.PresentationLayer.GridControl;
using Torvozo.Services;
using Torvozo.Services.Dialog;
using Torvozo.AddOnCGL;
using Torvozo.CRMApplication.Authorization;
using Torvozo.CRMApplication.Dialog;
using Torvozo.CRMServices;
using Torvozo.SystemServices;

namespace Torvozo.CRMApplication {
    /// <summary>
    /// This class is a <see cref="PropertySheetControl"/>. It is always used as a control, never a windows.
    /// </summary>
    internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl {
        #region Members

        /// <summary>
        /// Domain number passed together with each message number to LocalizedText, both in
        /// FindMessage and in the default branch of GetDeliveryModeName.
        /// </summary>
        private const int _cLocalizationDomain = 3;
        private TorvoZo.Windows.Forms.TreeViewPad _padTreeView;
        /// <summary>
        /// Login passed to every OrderServiceManager call. The public constructor assigns it just
        /// before LoadControls. The protected constructor never sets it, so it stays null there.
        /// </summary>
        private readonly LoginView _login;
        private readonly IWindowManager _windowManagerOwner;
        private bool _modifyOperationsRight;
        private bool _conformityChangeRight;
        private bool _checkingRight;
        private bool _orderOperationsAreLoaded;
        private Image _imgPackage;
        private Image _imgMerchandise;
        private Image _imgProduct;
        private Image _imgProduced;
        private Image _imgOrder;
        private Image _imgTicket;
        /// <summary>
        /// Empty bitmap of the same text-height size as the other tree images. It is created in the
        /// constructor rather than loaded from resources, so all its pixels start transparent.
        /// </summary>
        private Image _imgBlank;
        private Image _setConformityUncheckedImage;
        private Image _setConformityCheckedImage;
        private Image _setConformityInvalidImage;
        private Image _setConformityBlockedImage;
        /// <summary>
        /// Holds every menu item that LoadControls creates for the invalid and blocked drop-downs:
        /// two per rejection reason, each with its own click handler attached.
        /// </summary>
        private List<ToolStripMenuItem> _createdToolStripMenuItem = new List<ToolStripMenuItem>();
        private Icon _iconOrder;
        private Icon _iconTicket;
        private bool _firstPresentation = true;
        private Order _order;
        private TreeNode _selectedNode;
        private TreeNode _checkingNode;
        /// <summary>
        /// Fetched once with no order in LoadControls, then fetched again for the specific order
        /// each time the Order property is set. The later value replaces the earlier one.
        /// </summary>
        private AvailableProperties4OrderWindow _hiddenProperties;
        private AvailableProperties4OrderWindow _disabledProperties;
        private double _proportionFactor;
        private bool _modifyB2cCustomerIsAllowed = true;
        private bool _modifyDeliveryContactIsAllowed = true;
        /// <summary>
        /// Lookup tables keyed by ShortView.Id. Each is cleared and refilled in LoadControls
        /// alongside the matching relation control's values list, so an id held on the order can be
        /// turned back into the same struct the control shows.
        /// </summary>
        private Dictionary<string, OneToOneRelationStruct> _b2bCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _countries = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _locations = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _rejectionReasons = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _sources = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _conformityStatus = new Dictionary<string, OneToOneRelationStruct>();
        /// <summary>
        /// Keys here are enum member names, for example "DELIVERY" or "COLLECT", because the
        /// delivery-mode views are built from OrderDeliveryModeEnum rather than fetched from the
        /// service.
        /// </summary>
        private Dictionary<string, OneToOneRelationStruct> _deliveryModes = new Dictionary<string, OneToOneRelationStruct>();
        private List<TreeNode> _flatNodes = new List<TreeNode>();
        private Dictionary<string, OneToOneRelationStruct> _selectedB2CCustomers = new Dictionary<string, OneToOneRelationStruct>();
        private Dictionary<string, OneToOneRelationStruct> _selectedDeliveryContacts = new Dictionary<string, OneToOneRelationStruct>();
        private string _statusPendingMessage = string.Empty;
        private string _statusClosedMessage = string.Empty;
        private string _statusArchivedMessage = string.Empty;

        /// <summary>
        /// Field initializers run before the constructor body, so these three images already exist
        /// when the constructor assigns them to the toolbar buttons.
        /// </summary>
        private Image _editOperationsImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Order-Edit", 32, 32);
        private Image _editB2CCustomerImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2CCustomer", 32, 32);
        private Image _setConformityImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Edit", 32, 32);
        /// <summary>
        /// Starts true. Only the public constructor overwrites it with its argument, so a sheet
        /// built through the protected constructor stays read-only.
        /// </summary>
        private bool _isReadOnly = true;
        DateTime lastNodeSelection = DateTime.Now;
        const int minNodeSelectionDelay = 500;
        private const int _cMaxSelectedItemsInOneToOne = 30;

        #endregion

        #region Controls

        private System.ComponentModel.IContainer components;
        private TabControl tabControl;
        private TabPage tabPageFeatures;
        private TabPage tabPageOperations;
        private MassEditionLabel massEditionLabelRegistrationDate;
        private GroupBox groupBoxIdentification;
        private GroupBox groupBoxOrderDelivery;
        private GroupBox groupBoxOrderStatus;
        private MassEditionLabel massEditionLabelDeliveryDate;
        private CheckBox checkBoxDeliveryDateUnknown;
        private DateTimePicker dateTimePickerDeliveryDate;
        private OneToOneRelation oneToOneRelationLocation;
        private TextBox textBoxRegistrationDate;
        private Panel panelGridButton;
        private TableLayoutPanel tableLayoutPanelFeatures;
        private Panel panelGrid;
        private Label labelTaxAmountValue;
        private Label labelTaxAmount;
        private Label labelAmountWithTaxValue;
        private Label labelAmountWithTax;
        private Label labelAmountTaxFreeValue;
        private Label labelAmountTaxFree;
        private OneToOneRelation oneToOneRelationSource;
        private DateTimePicker dateTimePickerOrderDate;
        private TextBox textBoxOrderId;
        private MassEditionLabel massEditionLabelOrderDate;
        private TextBox textBoxExternalRef;
        private MassEditionLabel massEditionLabelOrderId;
        private MassEditionLabel massEditionLabelSource;
        private MandatoryPanel mandatoryPanelB2CCustomer;
        private OneToOneRelation oneToOneB2CCustomer;
        private MassEditionLabel massEditionLabelExternalRef;
        private MassEditionLabel massEditionLabelB2CCustomer;
        private TextBox textBoxIssuingDate;
        private MassEditionLabel massEditionLabelIssuingDate;
        private OneToOneRelation oneToOneRelationRejectionReason;
        private TextBox textBoxComment;
        private MassEditionLabel massEditionLabelRejectionReason;
        private MassEditionLabel massEditionLabelComment;
        private MassEditionLabel massEditionLabelStatus;
        private TextBox textBoxStatus;
        private Panel panelAddress;
        private OneToOneRelation oneToOneRelationCountry;
        private TextBox textBoxTown;
        private TextBox textBoxZipCode;
        private TextBox textBoxAddress3;
        private TextBox textBoxAddress2;
        private TextBox textBoxAddress1;
        private MassEditionLabel massEditionLabelAddress;
        private MassEditionLabel massEditionLabelCountry;
        private MassEditionLabel massEditionLabelTown;
        private MassEditionLabel massEditionLabelZipCode;
        private ToolStrip toolStripProducts;
        private ToolStripButton buttonEditOperations;
        private TableLayoutPanel tableLayoutPanelOrderDelivery;
        private Panel panelDeliveryDate;
        private Panel panelHomeDelivery;
        private MassEditionLabel massEditionLabelB2BCustomer;
        private OneToOneRelation oneToOneRelationB2BCustomer;
        private TextBox textBoxVoucher;
        private MassEditionLabel massEditionLabelVoucher;
        private TableLayoutPanel tableLayoutPanelIdentification;
        private Panel panelIdentification1;
        private Panel panelIdentification2;
        private TableLayoutPanel tableLayoutPanelOrderStatus;
        private Panel panelOrderStatus1;
        private Panel panelOrderStatus2;
        private Panel panelTown;
        private TreeView treeViewItems;
        private TorvoZo.Windows.Forms.Splitter splitterGrid;
        private Panel panelGridFooter;
        private Panel panelProductList;
        private Panel panelBrowser;
        private Panel panelBrowserBorders;
        private TableLayoutPanel tableLayoutPanel1;
        private ToolStripButton buttonEditB2CCustomer;
        private ToolStripButton buttonSetConformity;
        private TorvoZo.Windows.Forms.ReportViewerControl reportViewer;
        private ImageList treeViewItemImageList;
        private OneToOneRelation oneToOneRelationDeliveryMode;
        private MassEditionLabel massEditionLabelDeliveryMode;
        private Label LabelLocation;
        private System.Windows.Forms.Timer timerCheckingReport;
        private ToolStripSeparator toolStripConformitySeparator;
        private ToolStripButton buttonSetConformityChecked;
        private ToolStripButton buttonSetConformityUnChecked;
        private ToolStripSplitButton buttonSetConformityInvalid;
        private TextBox textBoxAddress4;
        private ToolStripSplitButton buttonSetConformityBlocked;
        private Panel panelDeliveryContact;
        private OneToOneRelation oneToOneRelationDeliveryContact;
        private MassEditionLabel massEditionLabelDeliveryContact;

        #endregion

        #region Inner types

        #region Nested Types

        /// <summary>
        /// The member names serve as string keys in treeViewItemImageList through Enum.GetName.
        /// LoadControls registers images for Blank, MainProduct, Package, Produced, Order,
        /// Merchandise and TicketProduct.
        /// </summary>
        private enum OperationImageKeyEnum {
            Order,
            MainProduct,
            Produced,
            Blank,
            Package,
            Merchandise,
            TicketProduct,
            TicketProductSolded,
            Travel,
        }

        #endregion

        #endregion

        #region Local Methods

        /// <summary>
        /// Static method to call a message from the database
        /// </summary>
        /// <param name="localizationNumber">Method can be find in the enumerator <see cref="LocalizationEnum"/>.</param>
        /// <returns>Message from the MDB file.</returns>
        private static string FindMessage(LocalizationEnum  localizationNumber) {
            // Casts the enum value to its int message number and looks it up in the fixed domain
            // of the MDB message file.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int) localizationNumber);
        }
        #endregion

        /// <summary>
        /// Only builds the designer controls. Login, window manager and lists are left unset and
        /// LoadControls is not called, so the relation controls stay empty.
        /// </summary>
        protected PropertySheetOrder() {
            InitializeComponent();
        }

        /// <summary>
        /// The base class receives the login, the order service manager and the order display type.
        /// The remaining arguments are stored below.
        /// </summary>
        public PropertySheetOrder(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation)
            : base(login, OrderServiceManager.MyInstance, HelperClass.OrderTypeDisplay) {
            InitializeComponent();
            // All six total-amount labels and their captions get the same bold font, so the totals
            // stand out from the other fields.
            labelTaxAmount.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelTaxAmountValue.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountTaxFree.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountTaxFreeValue.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountWithTax.Font = PresentationLayerHelper.cFont_Family10Bold;
            labelAmountWithTaxValue.Font = PresentationLayerHelper.cFont_Family10Bold;

            // Disposes the image the designer put on the button before _editOperationsImage
            // replaces it further down, so the old bitmap's resources are released instead of
            // waiting for collection.
            if (this.buttonEditOperations.Image != null) {
                this.buttonEditOperations.Image.Dispose();
            }


            // Tree image size follows the default text font height. For a font height of 16, for
            // example, the produced, product, package and merchandise bitmaps are requested at 16
            // by 16. The order and ticket bitmaps are loaded without a size, and their icons are
            // loaded too.
            int size = CustomText.DefaultCustomText.Font.Height;

            _iconTicket = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Ticket");
            _iconOrder = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");

            _imgProduced = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.CodingUnit", size, size);
            _imgProduct = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", size, size);

            _imgPackage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Package", size, size);
            _imgMerchandise = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Merchandise", size,
                                                                       size);
            _imgOrder = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order");
            _imgTicket = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Ticket");
            // Blank placeholder with the same dimensions as the sized images, so nodes using the
            // Blank key keep the same image width.
            _imgBlank = new Bitmap(size, size);

            // The conformity images use a fixed 32 by 32 size, matching the toolbar images created
            // in the field initializers rather than the text height.
            _setConformityInvalidImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Error", 32, 32);
            _setConformityCheckedImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Checked", 32, 32);
            _setConformityUncheckedImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Unchecked", 32, 32);
            _setConformityBlockedImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Locked", 32, 32);
            this.buttonEditOperations.Image = _editOperationsImage;
            this.buttonEditB2CCustomer.Image = _editB2CCustomerImage;
            buttonSetConformity.Image = _setConformityImage;
            buttonSetConformityChecked.Image = _setConformityCheckedImage;
            buttonSetConformityInvalid.Image = _setConformityInvalidImage;
            buttonSetConformityUnChecked.Image = _setConformityUncheckedImage;
            buttonSetConformityBlocked.Image = _setConformityBlockedImage;
            // Both person relations, the B2C customer and the delivery contact, show an edit
            // button. Their browse and edit button images are reset after the edit button is made
            // visible.
            oneToOneB2CCustomer.ButtonEditVisible = true;
            oneToOneB2CCustomer.ResetButtonBrowseImage();
            oneToOneB2CCustomer.ResetButtonEditImage();
            oneToOneRelationDeliveryContact.ButtonEditVisible = true;
            oneToOneRelationDeliveryContact.ResetButtonBrowseImage();
            oneToOneRelationDeliveryContact.ResetButtonEditImage();
            // LoadMessages runs only outside design mode, so the designer can build the control
            // without reaching the message database.
            if (!this.DesignMode) {
                LoadMessages();
            }

            // Stored before LoadControls, which passes _login to GetListItem and to the hidden and
            // disabled property queries.
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            _isReadOnly = isReadOnly;
            // Navigation between items is handed to the base class setting, unlike the read-only
            // flag, which is kept in a local field.
            this.AllowItemNavigation = allowNavigation;
            // Called last, once the images, login and window manager are in place, because it
            // fills lists and menus that depend on them.
            LoadControls();
        }

        /// <summary>
        /// Links the controls to their labels and to the order properties, fills the selection lists,
        /// the conformity reason menus and the tree view images, then loads the hidden and disabled properties.
        /// </summary>
        private void LoadControls() {
            // Gives both tab pages the sheet's BindingContext, so controls on either page share
            // the same binding managers as the sheet instead of each page creating its own.
            tabPageFeatures.BindingContext = this.BindingContext;
            tabPageOperations.BindingContext = this.BindingContext;

            // Pairs each label with its editor. Only the comment and the delivery mode pass an
            // extra AvailableProperties4OrderWindow value.
            SetLabelControls(this.massEditionLabelOrderId, this.textBoxOrderId);
            SetLabelControls(this.massEditionLabelB2CCustomer, this.oneToOneB2CCustomer);
            SetLabelControls(this.massEditionLabelB2BCustomer, this.oneToOneRelationB2BCustomer);
            SetLabelControls(this.massEditionLabelVoucher, this.textBoxVoucher);
            SetLabelControls(this.massEditionLabelStatus, this.textBoxStatus);
            SetLabelControls(this.massEditionLabelRegistrationDate, this.textBoxRegistrationDate);
            SetLabelControls(this.massEditionLabelIssuingDate, this.textBoxIssuingDate);
            SetLabelControls(this.massEditionLabelOrderDate, this.dateTimePickerOrderDate);
            SetLabelControls(this.massEditionLabelExternalRef, this.textBoxExternalRef);
            SetLabelControls(this.massEditionLabelComment, this.textBoxComment, AvailableProperties4OrderWindow.OrderComment);
            SetLabelControls(this.massEditionLabelSource, this.oneToOneRelationSource);
            SetLabelControls(this.massEditionLabelRejectionReason, this.oneToOneRelationRejectionReason);
            SetLabelControls(this.massEditionLabelDeliveryMode, this.oneToOneRelationDeliveryMode, AvailableProperties4OrderWindow.OrderDeliveryMode);
            SetLabelControls(this.massEditionLabelDeliveryDate, this.checkBoxDeliveryDateUnknown);

            // Properties are looked up by name through reflection, and GetProperty returns null
            // when no public property has that name. Renaming an Order property therefore requires
            // changing the string here too.
            SetControlProperty(textBoxAddress1, typeof(Order).GetProperty("Address1"));
            SetControlProperty(textBoxAddress2, typeof(Order).GetProperty("Address2"));
            SetControlProperty(textBoxAddress3, typeof(Order).GetProperty("Address3"));
            SetControlProperty(oneToOneRelationB2BCustomer, typeof(Order).GetProperty("B2BCustomerId"));
            SetControlProperty(oneToOneB2CCustomer, typeof(Order).GetProperty("B2CCustomerId"));
            SetControlProperty(textBoxComment, typeof(Order).GetProperty("Comment"));
            SetControlProperty(oneToOneRelationCountry, typeof(Order).GetProperty("CountryId"));
            SetControlProperty(dateTimePickerDeliveryDate, typeof(Order).GetProperty("DeliveryDate"));
            SetControlProperty(checkBoxDeliveryDateUnknown, typeof(Order).GetProperty("DeliveryDateUnknown"));
            SetControlProperty(textBoxExternalRef, typeof(Order).GetProperty("ExternalReference"));
            SetControlProperty(oneToOneRelationDeliveryMode, typeof(Order).GetProperty("DeliveryMode"));
            SetControlProperty(textBoxOrderId, typeof(Order).GetProperty("InternalReference"));
            SetControlProperty(textBoxIssuingDate, typeof(Order).GetProperty("IssuingDate"));
            SetControlProperty(oneToOneRelationLocation, typeof(Order).GetProperty("LocationId"));
            SetControlProperty(dateTimePickerOrderDate, typeof(Order).GetProperty("OrderDate"));
            SetControlProperty(textBoxRegistrationDate, typeof(Order).GetProperty("RegistrationDate"));
            SetControlProperty(oneToOneRelationRejectionReason, typeof(Order).GetProperty("RejectionReasonId"));
            SetControlProperty(oneToOneRelationSource, typeof(Order).GetProperty("SourceId"));
            SetControlProperty(textBoxStatus, typeof(Order).GetProperty("Status"));
            SetControlProperty(labelAmountWithTaxValue, typeof(Order).GetProperty("TotalAmount"));
            SetControlProperty(textBoxTown, typeof(Order).GetProperty("Town"));
            SetControlProperty(textBoxVoucher, typeof(Order).GetProperty("Voucher"));
            SetControlProperty(textBoxZipCode, typeof(Order).GetProperty("ZipCode"));
            SetControlProperty(oneToOneRelationDeliveryContact, typeof(Order).GetProperty("DeliveryContactId"));


            // Fill lists
            List<OneToOneRelationStruct> oneToOneList = null;
            // Both variables are reused for every list below, each time with a fresh list.
            ShortView[] lShortViewList = null;

            // Countries
            oneToOneList = new List<OneToOneRelationStruct>();
            // Cleared before refilling so that a second call keeps no stale entries. The indexer
            // overwrites on a duplicate Id, so the dictionary keeps the last view while the list
            // shown in the control keeps both.
            _countries.Clear();
            // Called with a null second argument. A null result skips the loop, and the control is
            // then filled with an empty array.
            lShortViewList = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.Country);
            if (lShortViewList != null) {
                foreach (ShortView lView in lShortViewList) {
                    OneToOneRelationStruct lOneToOneStruct = new OneToOneRelationStruct(lView, lView.StringRepresentation);
                    oneToOneList.Add(lOneToOneStruct);
                    _countries[lView.Id] = lOneToOneStruct;
                }
            }
            this.oneToOneRelationCountry.FillValuesList(oneToOneList.ToArray());

            // Locations
            oneToOneList = new List<OneToOneRelationStruct>();
            _locations.Clear();
            lShortViewList = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.Locations);
            if (lShortViewList != null) {
                foreach (ShortView lView in lShortViewList) {
                    OneToOneRelationStruct lOneToOneStruct = new OneToOneRelationStruct(lView, lView.StringRepresentation);
                    oneToOneList.Add(lOneToOneStruct);
                    _locations[lView.Id] = lOneToOneStruct;
                }
            }
            this.oneToOneRelationLocation.FillValuesList(oneToOneList.ToArray());

            // Rejection reasons
            oneToOneList = new List<OneToOneRelationStruct>();
            // Each rejection reason feeds three places: the relation control's list, the id
            // dictionary, and one menu item in each of the invalid and blocked drop-downs.
            _rejectionReasons.Clear();
            lShortViewList = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.RejectionReason);
            if (lShortViewList != null) {
                foreach (ShortView lView in lShortViewList) {
                    OneToOneRelationStruct lOneToOneStruct = new OneToOneRelationStruct(lView, lView.StringRepresentation);
                    oneToOneList.Add(lOneToOneStruct);
                    _rejectionReasons[lView.Id] = lOneToOneStruct;
                    ToolStripMenuItem toolStrip = null;
                    toolStrip = new ToolStripMenuItem();
                    // The count is zero only before the first item is added, so only the first
                    // reason is checked. With reasons A, B and C, for example, A is checked in
                    // both menus while B and C are not.
                    toolStrip.Checked = buttonSetConformityInvalid.DropDownItems.Count == 0;
                    toolStrip.Text = lView.StringRepresentation;
                    // The ShortView is stored in Tag, so the click handler can read the chosen
                    // reason from the sender's Tag.
                    toolStrip.Tag = lView;
                    this.buttonSetConformityInvalid.DropDownItems.Add(toolStrip);
                    // Invalid and blocked items use separate handlers, although they carry the
                    // same text and Tag.
                    toolStrip.Click += new EventHandler(SetConformityInvalidWithReason_Click);
                    _createdToolStripMenuItem.Add(toolStrip);
                    toolStrip = new ToolStripMenuItem();
                    toolStrip.Checked = buttonSetConformityBlocked.DropDownItems.Count == 0;
                    toolStrip.Text = lView.StringRepresentation;
                    toolStrip.Tag = lView;
                    this.buttonSetConformityBlocked.DropDownItems.Add(toolStrip);
                    toolStrip.Click += new EventHandler(SetConformityBlockedWithReason_Click);
                    // Each item is also kept in _createdToolStripMenuItem, so the items created
                    // here can be reached after the loop.
                    _createdToolStripMenuItem.Add(toolStrip);
                }
            }
            this.oneToOneRelationRejectionReason.FillValuesList(oneToOneList.ToArray());
            // The tooltip shows the first reason, which is the one checked above. An empty reason
            // list leaves the existing tooltips unchanged.
            if (this.buttonSetConformityInvalid.DropDownItems.Count > 0) {
                this.buttonSetConformityInvalid.ToolTipText = this.buttonSetConformityInvalid.DropDownItems[0].Text;
            }
            if (this.buttonSetConformityBlocked.DropDownItems.Count > 0) {
                this.buttonSetConformityBlocked.ToolTipText = this.buttonSetConformityBlocked.DropDownItems[0].Text;
            }

            // Sources
            oneToOneList = new List<OneToOneRelationStruct>();
            _sources.Clear();
            lShortViewList = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderDataListEnum.Source);
            if (lShortViewList != null) {
                foreach (ShortView lView in lShortViewList) {
                    OneToOneRelationStruct lOneToOneStruct = new OneToOneRelationStruct(lView, lView.StringRepresentation);
                    oneToOneList.Add(lOneToOneStruct);
                    _sources[lView.Id] = lOneToOneStruct;
                }
            }
            this.oneToOneRelationSource.FillValuesList(oneToOneList.ToArray());

            // Delivery modes
            oneToOneList = new List<OneToOneRelationStruct>();
            _deliveryModes.Clear();
            // Delivery modes come from every value of the enum, not from the service. The enum
            // name is passed as the first two ShortView arguments and the localized name as the
            // third, so COLLECT gives the Id "COLLECT" with the pickup message as its text.
            foreach (OrderDeliveryModeEnum lDeliveryMode in Enum.GetValues(typeof(OrderDeliveryModeEnum))) {
                ShortView lView = new ShortView(lDeliveryMode.ToString(), lDeliveryMode.ToString(), GetDeliveryModeName(lDeliveryMode));
                OneToOneRelationStruct lOneToOneStruct = new OneToOneRelationStruct(lView, lView.StringRepresentation);
                oneToOneList.Add(lOneToOneStruct);
                _deliveryModes[lView.Id] = lOneToOneStruct;
            }
            this.oneToOneRelationDeliveryMode.FillValuesList(oneToOneList.ToArray());

            // TreeView images
            treeViewItemImageList.Images.Clear();
            // The key is the enum member name as a string, for example "MainProduct", so tree
            // nodes must use these exact names to find their image.
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.Blank), _imgBlank);
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.MainProduct), _imgProduct);
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.Package), _imgPackage);
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.Produced), _imgProduced);
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.Order), _imgOrder);
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.Merchandise), _imgMerchandise);
            // The TicketProduct key points at the ticket image that the constructor loaded without
            // a size argument.
            treeViewItemImageList.Images.Add(Enum.GetName(typeof(OperationImageKeyEnum), OperationImageKeyEnum.TicketProduct), _imgTicket);


            // Hidden properties
            _hiddenProperties = OrderServiceManager.MyInstance.GetHiddenProperties(_login, null);

            // Disabled properties
            _disabledProperties = OrderServiceManager.MyInstance.GetDisabledProperties(_login, null);            

            // Runs only after both hidden and disabled sets are loaded, so it sees the current
            // values of both.
            UpdatePropertyContext();
        }

        /// <summary>
        /// Gets the localized name of a delivery mode.
        /// </summary>
        /// <param name="deliveryMode">Delivery mode for current order.</param>
        /// <returns>The localized delivery mode name.</returns>
        private string GetDeliveryModeName(OrderDeliveryModeEnum deliveryMode) {
            // Maps each known delivery mode to its message. Any other value falls to the Error
            // message, read through the same domain that FindMessage uses.
            switch (deliveryMode) {
                case OrderDeliveryModeEnum.DELIVERY:
                    return FindMessage(LocalizationEnum.DeliveryModeHome);

                case OrderDeliveryModeEnum.COLLECT:
                    return FindMessage(LocalizationEnum.DeliveryModePickup);

                case OrderDeliveryModeEnum.NotInitialized:
                    return FindMessage(LocalizationEnum.DeliveryModeUndefined);

                default:
                    return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)LocalizationEnum.Error);
            }
        }

        /// <summary>
        /// Property for Order data object.
        /// </summary>
        private Order Order {
            get { return _order; }
            set {
                // Detaches the handler from the previous order before replacing it, so changes on
                // the old order no longer reach this sheet. When the same instance is assigned
                // again, it ends up with exactly one subscription.
                if (this.Order != null) {
                    this.Order.PropertyChanged -= new PropertyChangedEventHandler(Order_PropertyChanged);
                }
                _order = value;
                // Tag exposes the current order on the control itself, and it is updated on every
                // assignment, including null.
                this.Tag = this.Order;

                // Fetched after _order is replaced, so both sets describe the new order. This also
                // runs when the new value is null.
                _hiddenProperties = OrderServiceManager.MyInstance.GetHiddenProperties(_login, Torvozo.CRMApplication.Order.OrderToOrderView(this.Order));
                _disabledProperties = OrderServiceManager.MyInstance.GetDisabledProperties(_login, Torvozo.CRMApplication.Order.OrderToOrderView(this.Order));

                // Applies the refreshed hidden and disabled sets before any property values are
                // pushed to the controls below.
                UpdatePropertyContext();

                if (this.Order != null) {
                    this.Order.PropertyChanged += new PropertyChangedEventHandler(Order_PropertyChanged);
                    // Replays one change notification for each public property of Order through
                    // reflection, as if every property had just changed, so the handler refreshes
                    // every control from the new order.
                    foreach (System.Reflection.PropertyInfo lProperty in typeof(Order).GetProperties()) {
                        Order_PropertyChanged(this.Order, new PropertyChangedEventArgs(lProperty.Name));
                    }
                    // Runs after the replay, so the mandatory check sees controls that already
                    // hold the new order's values.
                    SetMandatoriesDataFilled();
                }
            }
        }       
    }
}
