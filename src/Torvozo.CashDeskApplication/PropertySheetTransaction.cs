/*
 * Shows one cash-desk transaction as a grid of its product, ticket and payment rows grouped by
 * transaction, beside a report viewer and above an action pad. Setting the Transaction reloads the
 * grid table from the shift service. Focusing a row sets _levelType and _selectedId, which choose
 * the pad's actions in UpdateTransactionViewPad and the report that timerReport_Tick loads.
 * DoAction dispatches Default actions by level to invoicing, operation cancellation or ticket
 * cancellation, and after a cancellation closes the parent form and its owner with OK. Column
 * names are shared constants, so the service table, the column layout and the draw handlers must
 * agree on them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using Crystal = CrystalDecisions.CrystalReports.Engine;
using Torvozo.PresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.Helpers;
using TorvoZo.Resources;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Summary description for PropertySheetTransaction.
    /// </summary>
    internal class PropertySheetTransaction : TorvoZo.Windows.Forms.PropertySheetControl
    {
        #region Localization

        /// <summary>
        /// Domain number passed with each LocalizationEnum value to GetLocalizedText. Together they
        /// select one message from the localization file named by MyLocalization.MdbFileName.
        /// </summary>
        private const int _cLocalizationDomain = 63;

        /// <summary>
        /// Each member's ordinal (TotalAmount is 0, HeaderSelection is 1, and so on) is cast to int
        /// and used as the message number in FindMessage. Inserting or reordering members therefore
        /// changes which text every lookup returns.
        /// </summary>
        private enum LocalizationEnum
        {
            TotalAmount,
            HeaderSelection,
            ErrorPrinter,
            GlossaryDefinitionForTicketsMassiveCancellation,
            SingularTextForTicketsMassiveCancellation,
            MassiveTicketsCancellationError
        }

        /// <summary>
        /// Looks up one message in this class's domain. The selection header, the
        /// massive-cancellation window texts and its error message are all read through here.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int) localizationNumber);
        }

        #endregion

        #region Constants

        /// <summary>
        /// Field names of the grid's data table. UpdateDisplayColumns and the draw and focus
        /// handlers find columns and cell values by these strings. They must match the columns of
        /// the table that ShiftServiceManager.GetShiftItems returns, not only the schema built in
        /// InitObjectTable.
        /// </summary>
        private const string _cFilteredColumn = "Filtered";
        private const string _cQtyColumn = "Qty";
        private const string _cB2BCustomerColumn = "B2BCustomer";
        private const string _cTransactionIdentifierColumn = "TransactionIdentifier";
        private const string _cTransactionLabelColumn = "TransactionLabel";
        private const string _cTransactionCodeColumn = "TransactionCode";
        private const string _cInternalRefColumn = "InternalRef";
        private const string _cIdentifierColumn = "Identifier";
        private const string _cTicketIdentifierColumn = "TicketIdentifier";
        private const string _cDataCarrierNumberColumn = "DataCarrierNumber";
        private const string _cPermissionNumberColumn = "PermissionNumber";
        private const string _cStatusColumn = "Status";
        private const string _cQuantityColumn = "Quantity";
        private const string _cTypeColumn = "Type";
        private const string _cOperationDataColumn = "OperationData";
        private const string _cSaleStatusColumn = "SaleStatus";
        private const string _cPermissionStatusColumn = "PermissionStatus";
        private const string _cIsCancelableColumn = "IsCancelable";
        private const string _cUnitPriceColumn = "UnitPrice";
        private const string _cPriceColumn = "Price";
        private const string _cAmountColumn = "Amount";
        private const string _cCancellationId = "CancellationId";
        private const string _cTicketsMassiveCancellationId = "TicketsMassiveCancellationId";

        /// <summary>
        /// The member names serve as keys in treeViewItemImageList. The constructor adds an image
        /// for every member except StatusPrint.
        /// </summary>
        private enum OperationImageKeyEnum
        {
            Blank,
            StatusPrint,
            Product,
            ProductCancelled,
            KeycardTicket,
            KeycardTicketCancelled,
            BarcodeTicket,
            BarcodeTicketCancelled,
            SwatchTicket,
            SwatchTicketCancelled,
            Merchandise,
            MerchandiseCancelled,
            Package,
            PackageCancelled,
            Payment
        }

        /// <summary>
        /// Row icons. LoadImages creates them only when not in design mode; they are handed to grid
        /// cells in gridView_CustomDrawCell and to the tree image list, and each is disposed in
        /// Dispose.
        /// </summary>
        private Image _imgStatusPrint = null;
        private Image _imgBlank = null;
        private Image _imgTypeProduct = null;
        private Image _imgTypeProductCancelled = null;
        private Image _imgTypeKeycardTicket = null;
        private Image _imgTypeKeycardTicketCancelled = null;
        private Image _imgTypeBarcodeTicket = null;
        private Image _imgTypeBarcodeTicketCancelled = null;
        private Image _imgTypeSwatchTicket = null;
        private Image _imgTypeSwatchTicketCancelled = null;
        private Image _imgTypeMerchandise = null;
        private Image _imgTypeMerchandiseCancelled = null;
        private Image _imgTypePackage = null;
        private Image _imgTypePackageCancelled = null;
        private Image _imgTypePayment = null;

        /// <summary>
        /// Kind of grid row that has focus. gridView_FocusedRowChanged sets it.
        /// UpdateTransactionViewPad, DoAction, ReportsRefreshing and
        /// controlReportViewer_HyperLinkClick switch on it to choose the service that owns
        /// _selectedId.
        /// </summary>
        private enum LevelTypeEnum
        {
            Transaction,
            ProductOperation,
            Ticket,
            PaymentOperation
        }

        /// <summary>
        /// gridView_FocusedRowChanged ignores any focus change whose focused row handle equals this
        /// value.
        /// </summary>
        private const int _cWrongSelectedRowIndex = -999999;
        /// <summary>
        /// Separator inside TransactionLabel values; gridView_CustomColumnDisplayText displays only
        /// the text after its first occurrence.
        /// </summary>
        private const string _cTransactionSplitter = " #@# ";

        #endregion

        #region Fields

        /// <summary>
        /// Actions available for the current selection, keyed by action id.
        /// UpdateTransactionViewPad rebuilds it on every selection change.
        /// GetActionInfoEnabledValue and DoAction accept a Default action only when its first
        /// reference id is a key here.
        /// </summary>
        private Dictionary<string, TransactionActionView> _actions = new Dictionary<string, TransactionActionView>();
        private TorvoZo.Windows.Forms.ActionPad _defaultEmptyActionPad = null;
        /// <summary>
        /// The pad actually displayed. BindProperties places it in panelActionPad and subscribes to
        /// its clicks, UpdateTransactionViewPad recomputes its buttons, and Dispose unsubscribes
        /// from it and disposes it.
        /// </summary>
        private TorvoZo.Windows.Forms.ActionPad _transactionViewPad = new TorvoZo.Windows.Forms.ActionPad();
        private TorvoZo.Windows.Forms.IWindowManager _windowManagerOwner = null;
        private Context _currentContext = null;
        /// <summary>
        /// Grid data source. InitObjectTable gives it a schema. RefreshData replaces the instance
        /// with the service's table whenever a Transaction is set.
        /// </summary>
        private DataTable _dataTable = new DataTable();

        /// <summary>
        /// Cancelable tickets offered in the massive-cancellation list, with _ticketIds used as a
        /// set of the ids already added. FillGlobalTicketsList fills both while cells are painted,
        /// and RefreshData clears them. They hold only tickets from rows drawn since the last
        /// reload.
        /// </summary>
        private List<ListItemView> _tickets = new List<ListItemView>();
        private Dictionary<String, String> _ticketIds = new Dictionary<string, string>();

        /// <summary>
        /// Transaction reports cached by transaction id, so reselecting the transaction row reuses
        /// the loaded document. Dispose closes and disposes each cached report.
        /// </summary>
        private Dictionary<String, Crystal.ReportDocument> _openedReports = new Dictionary<String, Crystal.ReportDocument>();

        /// <summary>
        /// Panel the action pad showed right after its last recompute; GetActionPadStartPanel
        /// returns it.
        /// </summary>
        private Control _actionPadStartPanel = null;
        /// <summary>
        /// Service view of the displayed transaction. It is used for invoicing, validations, action
        /// lookups and report requests, and its Id becomes _selectedId when a group row is focused.
        /// </summary>
        private TransactionView _selectedTransaction = null;
        /// <summary>
        /// Returned by the IsReadOnly override; set once, by the constructor.
        /// </summary>
        private bool _isReadOnly = true;

        /// <summary>
        /// Current selection: the level, and the id of the transaction, product operation, ticket
        /// or payment operation focused in the grid. timerReport_Tick compares _selectedId with
        /// _selectedLevelId to decide whether the report must be reloaded.
        /// </summary>
        private LevelTypeEnum _levelType = LevelTypeEnum.Transaction;
        private string _selectedId = null;

        /// <summary>
        /// Invoice reports that DoAction fetches at transaction level just before
        /// DoInvoiceOfTransaction walks through them.
        /// </summary>
        private InvoiceReportView[] _invoiceReports = null;
        /// <summary>
        /// Column filters passed by the caller. GetTicketIndex matches them against the loaded rows
        /// to choose the row preselected in OnLoad.
        /// </summary>
        private TorvoZo.Windows.Forms.ColumnFilter[] _myFilters = null;

        /// <summary>
        /// Set to true at the end of UpdateDisplayColumns and left true afterwards. Until then
        /// gridView_FocusedRowChanged does nothing, so focus events raised while the grid is bound
        /// and its columns are removed do not change the selection.
        /// </summary>
        private bool _updateDisplayIsOk = false;
        private Transaction _transaction = null;
        /// <summary>
        /// Operations produced by the last cancellation run here; exposed through
        /// CancelProductOperations.
        /// </summary>
        private ProductOperationView[] _cancelProductOperations = null;
        private CashDeskWindowManager _cashDeskWindowManager = null;
        /// <summary>
        /// Width of panelTransactionView divided by the split position, stored when the user moves
        /// the splitter. Zero means the splitter was never moved, and resizes then split the panel
        /// in half.
        /// </summary>
        private double _proportionFactor = 0.0;
        #endregion

        #region Constructors

        /// <summary>
        /// Parameterless form: no owners, no context, read-only, no item navigation, the default
        /// transaction type display and no filters.
        /// </summary>
        public PropertySheetTransaction()
            : this(null, null, null, true, false, HelperClass.TransactionTypeDisplay, null)
        {
        }

        #endregion


        #region Constructors

        /// <summary>
        /// Builds the control for one cash-desk context. cashDeskWindowManager is stored straight
        /// into the field, so this constructor does not subscribe to its TransactionWasClosed
        /// event; only assigning the CashDeskWindowManager property does. The filters are kept for
        /// GetTicketIndex in OnLoad.
        /// </summary>
        public PropertySheetTransaction(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner,
                                        CashDeskWindowManager cashDeskWindowManager,
                                        Context currentContext, 
                                        bool isReadOnly, 
                                        bool allowNavigation,
                                        TorvoZo.Windows.Forms.TypeDisplay typeDisplay,
                                        TorvoZo.Windows.Forms.ColumnFilter[] myFilters)
        {
            // InitializeComponent must run first. LoadImages reads gridView's row font height, and
            // the image list filled below is created there.
            InitializeComponent();
            grid.DefaultImageDisplay = true;

            // Images and type display are set up only at run time, so no resources are loaded in
            // design mode and the image fields stay null there.
            if (!DesignMode)
            {
                LoadImages();
                TypeDisplay = typeDisplay;
            }

            this._currentContext = currentContext;
            this._windowManagerOwner = windowManagerOwner;
            this._cashDeskWindowManager = cashDeskWindowManager;
            this._isReadOnly = isReadOnly;
            this._myFilters = myFilters;
            AllowItemNavigation = allowNavigation;

            // Gives the data table its empty schema, so the grid has columns before any
            // transaction is loaded.
            InitObjectTable();

            //Init TreeView list
            treeViewItemImageList.Images.Clear();
            // Images are registered under the OperationImageKeyEnum names, so tree nodes can refer
            // to them by key. They are the same bitmap instances the grid cells use.
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Blank.ToString(), _imgBlank);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Product.ToString(), _imgTypeProduct);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.ProductCancelled.ToString(), _imgTypeProductCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.KeycardTicket.ToString(), _imgTypeKeycardTicket);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.KeycardTicketCancelled.ToString(), _imgTypeKeycardTicketCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.BarcodeTicket.ToString(), _imgTypeBarcodeTicket);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.BarcodeTicketCancelled.ToString(), _imgTypeBarcodeTicketCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.SwatchTicket.ToString(), _imgTypeSwatchTicket);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.SwatchTicketCancelled.ToString(), _imgTypeSwatchTicketCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Merchandise.ToString(), _imgTypeMerchandise);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.MerchandiseCancelled.ToString(), _imgTypeMerchandiseCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Package.ToString(), _imgTypePackage);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.PackageCancelled.ToString(), _imgTypePackageCancelled);
            treeViewItemImageList.Images.Add(OperationImageKeyEnum.Payment.ToString(), _imgTypePayment);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Setting the transaction also stores it in Tag and reloads the grid through RefreshData.
        /// The field is assigned first because RefreshData reads it back through this property.
        /// </summary>
        private Transaction Transaction
        {
            get { return _transaction; }
            set
            {
                _transaction = value;
                this.Tag = this.Transaction;
                RefreshData();
            }
        }

        /// <summary>
        /// Holds what the last cancellation in this control produced; null until one has run.
        /// </summary>
        public ProductOperationView[] CancelProductOperations
        {
            get { return _cancelProductOperations; }
        }

        /// <summary>
        /// Assigning moves the TransactionWasClosed subscription from the old manager to the new
        /// one, so the handler is attached at most once through this property. Dispose assigns null
        /// to detach it.
        /// </summary>
        internal CashDeskWindowManager CashDeskWindowManager
        {
            get { return (_cashDeskWindowManager); }
            set
            {
                if (this.CashDeskWindowManager != null)
                {
                    this.CashDeskWindowManager.TransactionWasClosed -= new System.EventHandler(this.CashDeskWindowManager_TransactionWasClosed);
                }

                _cashDeskWindowManager = value;

                if (this.CashDeskWindowManager != null)
                {
                    this.CashDeskWindowManager.TransactionWasClosed += new System.EventHandler(this.CashDeskWindowManager_TransactionWasClosed);
                }
            }
        }
        /// <summary>
        /// Reloads the grid when the window manager reports a closed transaction, so the rows
        /// reflect the new state.
        /// </summary>
        private void CashDeskWindowManager_TransactionWasClosed(object sender, EventArgs e)
        {
            RefreshData();
        }
        #endregion

        #region Events Methods

        /// <summary>
        /// Only ActionButton clicks are forwarded. HelperClass.DoActionGeneric gets the login, this
        /// control and the pad, so it can act on the clicked button.
        /// </summary>
        private void TransactionViewPad_ButtonClicked(object sender, EventArgs e)
        {
            if (sender is TorvoZo.Windows.Forms.ActionButton)
            {
                TorvoZo.Windows.Forms.ActionButton btn = (sender as TorvoZo.Windows.Forms.ActionButton);
                HelperClass.DoActionGeneric(_currentContext.Login, this, _transactionViewPad, btn);
            }
        }
        #endregion

        #region Overrides Methods

        

        /// <summary>
        /// Decides whether a pad button is enabled. A disabled pad disables everything. Default
        /// needs a non-empty first reference id that is a key in _actions, and PageUp needs only a
        /// non-empty first reference id. PageDown and PurchaseCancel are always enabled, and any
        /// other action, or null info, is disabled. When method-call tracking is on, trace entries
        /// bracket the decision.
        /// </summary>
        private bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(System.Reflection.MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);

            try
            {
                if (actionInfo == null) return (false);
                if (!_transactionViewPad.Enabled) return (false);

                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.Default:
                        if ((actionInfo.ReferenceIds == null) || (actionInfo.ReferenceIds.Length == 0) || (String.IsNullOrEmpty(actionInfo.ReferenceIds[0])))
                            return (false);

                        if (_actions.ContainsKey(actionInfo.ReferenceIds[0]))
                            return (true);

                        return (false);
                    case ActionPadActionEnum.PageUp:
                        if ((actionInfo.ReferenceIds == null) || (actionInfo.ReferenceIds.Length == 0) || (String.IsNullOrEmpty(actionInfo.ReferenceIds[0])))
                            return (false);

                        return (true);
                    case ActionPadActionEnum.PageDown:
                    case ActionPadActionEnum.PurchaseCancel:
                        return (true);
                    default:
                        return (false);
                }
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(System.Reflection.MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            }
        }
        /// <summary>
        /// Returns the panel recorded by UpdateTransactionViewPad after its last recompute.
        /// </summary>
        private Control GetActionPadStartPanel()
        {
            return (_actionPadStartPanel);
        }

        /// <summary>
        /// Runs a pad action for the current selection. PageUp, PageDown, PurchaseCancel and
        /// PassOff return false at once and are not handled here. Every other action returns true,
        /// whether or not anything ran. Only Default actions whose first reference id is in
        /// _actions do work, dispatched on _levelType. PaymentOperation level has no case, so its
        /// actions do nothing here.
        /// </summary>
        private bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
        {
            if (actionInfo == null) return (false);
            if ((actionInfo.Action == ActionPadActionEnum.PageUp) || (actionInfo.Action == ActionPadActionEnum.PageDown) || (actionInfo.Action == ActionPadActionEnum.PurchaseCancel) || (actionInfo.Action == ActionPadActionEnum.PassOff))
                return (false);

            Cursor oldCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), String.Format("{0};usesBlocked={1}", actionInfo.Action, buttonUsesBlocked));

            // Stays true on every path below. The level branches signal success by closing forms,
            // not through this value.
            bool result = true;

            try
            {
                if ((actionInfo.Action == ActionPadActionEnum.Default) &&
                    (actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length != 0) &&
                    (_actions.ContainsKey(actionInfo.ReferenceIds[0])))
                {
                    TransactionActionView action = _actions[actionInfo.ReferenceIds[0]];
                    if (action == null) return result;

                    switch (_levelType)
                    {
                        //Transaction level
                        case LevelTypeEnum.Transaction:
                            // At transaction level the action id is not checked. Any accepted
                            // Default action fetches the invoice reports for the selected
                            // transaction and runs the invoicing flow.
                            if (_selectedTransaction != null)
                            {
                                _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsOnDemandWithStandardFormat(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                                //Invoice transaction
                                DoInvoiceOfTransaction();
                            }
                            break;
                        //Operation level
                        case LevelTypeEnum.ProductOperation:
                            //Cancellation
                            if (action.Id == _cCancellationId)
                            {
                                // The action id picks the flow: the cancellation id cancels the
                                // focused operation, and the massive-cancellation id opens the
                                // ticket list. After success both this sheet's form and its owner
                                // are closed with DialogResult.OK, so the caller of the owner
                                // dialog sees that something changed.
                                if (!String.IsNullOrEmpty(_selectedId) && DoCancellationOperation())
                                {
                                    this.ParentForm.DialogResult = DialogResult.OK;
                                    this.ParentForm.Close();
                                    this.ParentForm.Owner.DialogResult = DialogResult.OK;
                                    this.ParentForm.Owner.Close();
                                }
                            }
                            else if (action.Id == _cTicketsMassiveCancellationId)
                            {
                                // DoTicketsMassiveCancellation returns OK whenever its list was
                                // confirmed. The forms therefore close even when none of the
                                // selected tickets ended up cancelled.
                                if (!String.IsNullOrEmpty(_selectedId) && DoTicketsMassiveCancellation() == DialogResult.OK)
                                {
                                    this.ParentForm.DialogResult = DialogResult.OK;
                                    this.ParentForm.Close();
                                    this.ParentForm.Owner.DialogResult = DialogResult.OK;
                                    this.ParentForm.Owner.Close();
                                }
                            }
                            break;
                        //Product ticket level
                        case LevelTypeEnum.Ticket:
                            //Cancel ticket
                            if (!String.IsNullOrEmpty(_selectedId) && DoCancelTicket())
                            {
                                // At ticket level any accepted Default action cancels the focused
                                // ticket. The forms close only if DoCancelTicket reports that the
                                // cancellation ran.
                                this.ParentForm.DialogResult = DialogResult.OK;
                                this.ParentForm.Close();
                                this.ParentForm.Owner.DialogResult = DialogResult.OK;
                                this.ParentForm.Owner.Close();
                            }
                            break;
                    }
                }
                return result;
            }
            finally
            {
                // Restores the cursor and closes the trace even when an action throws.
                Cursor = oldCursor;
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), actionInfo.Action.ToString());
            }
        }

        /// <summary>
        /// Closes the form that hosts this control, if there is one.
        /// </summary>
        private void OnCloseWindowRequired(EventArgs e)
        {
            Form parentForm = FindForm();
            if (parentForm != null)
                parentForm.Close();
        }

        /// <summary>
        /// Reissues the focused product operation through IssuingManager. Nothing happens for a
        /// Witness login, without a selection, outside product-operation level, or when the
        /// operation cannot be loaded.
        /// </summary>
        private void DoDuplicateOfOperation()
        {
            if ((_currentContext.Login.LoginMode == LoginModeEnum.Witness) || (_selectedId == null) || (_levelType != LevelTypeEnum.ProductOperation)) return;
            ProductOperationView productOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, _selectedId);
            if (productOperation == null) return;
            IssuingManager.DoDuplicateOfOperation(_currentContext, productOperation);
        }

        /// <summary>
        /// Produces each invoice report in _invoiceReports for the selected transaction. For each
        /// report it asks for a delivery mode, captures and validates the addressee when the report
        /// requires one, asks for an email when delivering by email, then calls
        /// HelperClass.HandleInvoice. Any step the user cancels skips only that report and moves on
        /// to the next.
        /// </summary>
        private void DoInvoiceOfTransaction()
        {
            if ((_invoiceReports == null) || (_invoiceReports.Length == 0)) return;

            Cursor curs = Cursor;
            try
            {
                Cursor = Cursors.WaitCursor;
                //Init
                AttributeView[] invoiceReportAttributes = null;
                // topazId will hold the chosen addressee's id for validation, email capture and
                // the correction window.
                string topazId = String.Empty;

                //Invoke all Invoices
                foreach (InvoiceReportView invReport in _invoiceReports)
                {
                    // Null reports and reports whose production mode is Nothing are skipped
                    // without any prompt.
                    if ((invReport != null) && (invReport.ProductionMode != InvoiceProductionModeEnum.Nothing))
                    {
                        // Reset for each report, so one report's addressee never carries over to
                        // the next.
                        invoiceReportAttributes = null;
                        topazId = String.Empty;
                        //Select invoice delivery mode
                        HelperClass.InvoiceDeliveryModeEnum invoiceDeliveryMode = HelperClass.SelectInvoiceDeliveryMode(_windowManagerOwner, invReport);
                        // Cancelling the delivery-mode choice skips this report.
                        if (invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Cancelled)
                            continue; //go to next invoice

                        //Capture addressee customer
                        if ((invReport.AddresseeCapture) && (String.IsNullOrEmpty(_selectedTransaction.B2BCustomerId)))
                        {
                            // Addressees are captured only when the transaction has no B2B
                            // customer. With no B2C customers nothing is set. With exactly one, it
                            // is used without asking. With several, the user picks one in a
                            // selection window.
                            ListAttributeTypeView addressees = B2CCustomerServiceManager.MyInstance.GetTransactionB2CCustomers(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                            if ((addressees != null) && (addressees.List != null) && (addressees.List.Length != 0))
                            {
                                if (addressees.List.Length == 1)
                                {
                                    //Add new attribute value for addressee selected
                                    invoiceReportAttributes = new AttributeView[] { new AttributeView(string.Empty, string.Empty, addressees.Id,
                                                                                                      addressees.List[0], 0) };
                                    topazId = addressees.List[0].Id;
                                }
                                else
                                {
                                    // The list control and the window are disposed when the
                                    // selection ends. The cursor is set to Default while the modal
                                    // window is open and back to WaitCursor afterwards. A
                                    // cancelled selection skips this report.
                                    using (IListDataControlManager list = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(addressees))
                                    using (ControlListData control = new ControlListData(list))
                                    using (InvoiceAddresseeWindowManager invoiceAddresseeWindowManager =
                                        new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift,
                                                                          _selectedTransaction, invReport, "", false))
                                    {
                                        invoiceAddresseeWindowManager.ControlHeader = FindMessage(LocalizationEnum.HeaderSelection) +
                                                                                      Torvozo.Internationalization.LocalizedText.Colon;
                                        invoiceAddresseeWindowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                                        Cursor = Cursors.Default;
                                        Torvozo.CashDeskPresentationLayer.HelperClass.OnWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(invoiceAddresseeWindowManager, control));
                                        Cursor = Cursors.WaitCursor;
                                        if (invoiceAddresseeWindowManager.DialogResult == DialogResult.OK)
                                        {
                                            //Add new attribute value for addressee selected
                                            ListItem selectedAddressee = (ListItem)list.Value;
                                            // An OK without a selected item still builds an
                                            // attribute, with a null list item and a null topazId.
                                            ListItemView selectedListItemView = null;
                                            if (selectedAddressee != null)
                                                selectedListItemView = new ListItemView(selectedAddressee.Id, selectedAddressee.Name);
                                            invoiceReportAttributes = new AttributeView[] { new AttributeView(string.Empty, string.Empty, addressees.Id, selectedListItemView, 0) };
                                            topazId = selectedListItemView != null ? selectedListItemView.Id : null;
                                        }
                                        else
                                            continue; //go to next invoice
                                    }
                                }
                            }
                        }

                        //Validate invoice data
                        if (invReport.AddresseeCapture)
                        {
                            // Validation runs whenever the report captures addressees, even if
                            // none was chosen above. A null result counts as valid. A false result
                            // opens the addressee window in its editing mode with the current
                            // topazId; on OK its attributes replace those chosen above, and any
                            // other result skips the report.
                            ValidationView ok = TransactionServiceManager.MyInstance.ValidateInvoiceAttribute(_currentContext.Login, _currentContext.Shift, _selectedTransaction, topazId, invReport);
                            if ((ok != null) && (!ok.Value))
                            {
                                using (InvoiceAddresseeWindowManager invoiceAddresseeWindowManager = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift,
                                                                                                                               _selectedTransaction, invReport, topazId, true))
                                {
                                    Torvozo.CashDeskPresentationLayer.HelperClass.OnWindowRequired(this.FindForm(), new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(invoiceAddresseeWindowManager, null));
                                    if (invoiceAddresseeWindowManager.DialogResult == DialogResult.OK)
                                        invoiceReportAttributes = invoiceAddresseeWindowManager.Attributes;
                                    else
                                        continue; //go to next invoice
                                }
                            }
                        }

                        //Capture Email
                        string invoiceEmail = null;
                        // Email delivery needs an address; a null or empty capture skips the
                        // report.
                        if (invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Email)
                        {
                            //Capture email
                            invoiceEmail = HelperClass.CaptureEmail(_windowManagerOwner, _currentContext, _selectedTransaction, topazId, invReport);
                            if (String.IsNullOrEmpty(invoiceEmail))
                                continue; //go to next invoice
                        }

                        //Handle Invoice
                        HelperClass.HandleInvoice(_windowManagerOwner, null, _currentContext.Shift, _selectedTransaction, invoiceReportAttributes, invReport, invoiceDeliveryMode, invoiceEmail);
                    }
                }
            }
            finally
            {
                // Restores the caller's cursor even if a dialog or service call throws.
                this.Cursor = curs;
            }
        }

        /// <summary>
        /// Cancels the focused product operation. The id is first looked up as a payment operation;
        /// if it is one, nothing is cancelled and the result stays false. A product operation is
        /// validated and the validation message shown. It is deleted through the cash-desk window
        /// manager when validation returned null or true and a manager is set, and it then becomes
        /// the single entry of _cancelProductOperations. The pad buttons are refreshed on every
        /// path past the first guard.
        /// </summary>
        private bool DoCancellationOperation()
        {
            string operationId = _selectedId;
            bool result = false;

            if (String.IsNullOrEmpty(operationId) || (_windowManagerOwner == null)) return result;

            Cursor currentCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            //Payment operation ?
            PaymentOperationView selectedPaymentOperation = PaymentOperationServiceManager.MyInstance.GetPaymentOperation(operationId);
            if (selectedPaymentOperation == null)
            {
                //Product or cash payment operation
                ProductOperationView selectedProductOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, operationId);
                if (selectedProductOperation != null)
                {
                    //Check -Can it be cancelled ?
                    ValidationView isCancelable = TransactionServiceManager.MyInstance.ValidateCancelProductOperation(_currentContext.Login, _currentContext.Shift, _selectedTransaction,
                                                                                                                      selectedProductOperation, ProductCancellationModeEnum.Normal);
                    // The normal cursor is restored before the validation message is shown, and
                    // goes back to WaitCursor only for the deletion.
                    Cursor = Cursors.Default;
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, isCancelable);

                    //Do cancellation
                    if ((isCancelable == null) || ((isCancelable.Value) && (_cashDeskWindowManager != null)))
                    {
                        Cursor = Cursors.WaitCursor;
                        _cashDeskWindowManager.DeleteProductOperationView(_selectedTransaction.Id, selectedProductOperation, ProductCancellationModeEnum.Normal);
                        _cancelProductOperations = new ProductOperationView[] { selectedProductOperation };
                        result = true;
                    }
                }
            }

            HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, _transactionViewPad);

            Cursor = currentCursor;
            return result;
        }

        /// <summary>
        /// Cancels the ticket whose id is _selectedId once ValidateCancelTicket allows it. Unlike
        /// DoCancellationOperation, a null validation result blocks the cancellation here. The
        /// operations returned by CancelTicket are stored for CancelProductOperations, and the pad
        /// buttons are refreshed when there are any.
        /// </summary>
        private bool DoCancelTicket()
        {
            bool result = false;

            if (String.IsNullOrEmpty(_selectedId) || (_windowManagerOwner == null)) return result;

            Cursor curs = Cursor;
            this.Cursor = Cursors.WaitCursor;

            //Ticket operation
            TicketView selectedTicket = TicketServiceManager.MyInstance.GetTicket(_currentContext.Login, _selectedId);

            if (selectedTicket != null)
            {
                // Can it be cancelled?
                ValidationView isCancelable = ProductOperationServiceManager.MyInstance.ValidateCancelTicket(_currentContext.Login, _currentContext.Shift, _selectedTransaction, selectedTicket);
                Cursor = Cursors.Default;
                Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, isCancelable);

                // Do cancellation
                if ((isCancelable != null) && (isCancelable.Value))
                {
                    Cursor = Cursors.WaitCursor;
                    _cancelProductOperations = ProductOperationServiceManager.MyInstance.CancelTicket(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, selectedTicket);
                    result = true;
                }
                if ((_cancelProductOperations != null) && (_cancelProductOperations.Length != 0))
                {
                    HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, _transactionViewPad);
                }
            }
            this.Cursor = curs;
            return result;
        }

        /// <summary>
        /// Lets the user pick tickets to cancel from _tickets, then cancels them. With no collected
        /// tickets it shows an error and returns Cancel. A non-OK dialog result is returned as it
        /// is. Otherwise OK is returned after the chosen tickets are processed, whether or not any
        /// cancellation succeeded.
        /// </summary>
        private DialogResult DoTicketsMassiveCancellation()
        {
            Cursor oldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            if ((_tickets != null) && (_tickets.Count > 0))
            {
                // The list rejects values not in it and allows several choices. Its items are the
                // cancelable tickets gathered while painting.
                ListAttributeTypeView listAttributeTypeView = new ListAttributeTypeView();
                listAttributeTypeView.ValueOutsideListAuthorized = false;
                listAttributeTypeView.MultiSelectionAllowed = true;

                if ((_tickets != null) && (_tickets.Count > 0))
                    listAttributeTypeView.List = _tickets.ToArray();
                
                using (IListDataControlManager listDataControlManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(listAttributeTypeView))
                using (ControlListData controlListData = new ControlListData(listDataControlManager))
                {
                    using (TorvoZo.Windows.Forms.SecondaryWindowManager secondaryWindowManagerOwner = new TorvoZo.Windows.Forms.SecondaryWindowManager())
                    {
                        // This method loads the window's icon and bitmap and disposes them right
                        // after the window closes.
                        secondaryWindowManagerOwner.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Ticket-Delete");
                        secondaryWindowManagerOwner.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Ticket-Delete", 32, 32);
                        secondaryWindowManagerOwner.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionForTicketsMassiveCancellation);
                        secondaryWindowManagerOwner.TitleText = FindMessage(LocalizationEnum.SingularTextForTicketsMassiveCancellation);
                        secondaryWindowManagerOwner.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;
                        TorvoZo.Windows.Forms.SecondaryWindowEventArgs e = new TorvoZo.Windows.Forms.SecondaryWindowEventArgs(secondaryWindowManagerOwner, controlListData);
                        PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), e);

                        secondaryWindowManagerOwner.TitleIcon.Dispose();
                        secondaryWindowManagerOwner.DefinitionImage.Dispose();
                        // The cursor is restored before leaving early.
                        if (secondaryWindowManagerOwner.DialogResult != DialogResult.OK)
                        {
                            this.Cursor = oldCursor;
                            return secondaryWindowManagerOwner.DialogResult;
                        }
                    }

                    // The selection comes back as a ListItem[] when several tickets were chosen
                    // and as a single ListItem otherwise. Each ticket in a multiple selection that
                    // can be loaded is cancelled in turn. A single ticket is validated first and
                    // its message shown, and it is cancelled only on a non-null true result.
                    if ((controlListData != null) && (listDataControlManager != null) && (listDataControlManager.Value != null))
                    {
                        this.Cursor = Cursors.WaitCursor;
                        if (listDataControlManager.Value is ListItem[])
                        {
                            ListItem[] selectedTickets = (ListItem[])listDataControlManager.Value;
                            foreach (ListItem item in selectedTickets)
                            {
                                TicketView ticket = TicketServiceManager.MyInstance.GetTicket(_currentContext.Login, item.Id);
                                if (ticket != null)
                                {
                                    _cancelProductOperations = ProductOperationServiceManager.MyInstance.CancelTicket(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, ticket);
                                }
                            }
                        }
                        else if (listDataControlManager.Value is ListItem)
                        {
                            ListItem item = (ListItem)listDataControlManager.Value;
                            TicketView ticket = TicketServiceManager.MyInstance.GetTicket(_currentContext.Login, item.Id);
                            ValidationView ok = ProductOperationServiceManager.MyInstance.ValidateCancelTicket(_currentContext.Login, _currentContext.Shift, _selectedTransaction, ticket);
                            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, ok);
                            if ((ticket != null) && (ok != null) && (ok.Value))
                            {
                                _cancelProductOperations = ProductOperationServiceManager.MyInstance.CancelTicket(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, ticket);
                            }
                        }

                        // The buttons are refreshed only when _cancelProductOperations holds at
                        // least one operation.
                        if ((_cancelProductOperations != null) && (_cancelProductOperations.Length != 0))
                        {
                            HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, _transactionViewPad);
                        }
                    }
                }
            }
            else
            {
                // No cancelable ticket has been collected, so the user is told and Cancel is
                // returned, which keeps the forms open in DoAction.
                Torvozo.Application.HelperClass.ShowInformationMessageBox(_windowManagerOwner, FindMessage(LocalizationEnum.MassiveTicketsCancellationError), "");
                this.Cursor = Cursors.Default;
                return DialogResult.Cancel;
            }
            this.Cursor = oldCursor;
            return DialogResult.OK;
        }

        #endregion

        #region Methods

       
        /// <summary>
        /// Loads each row icon as a square bitmap as tall as the grid's row font, so icons match
        /// the row height. The blank image is an empty square sized to the default CustomText font.
        /// </summary>
        private void LoadImages()
        {
            _imgStatusPrint = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.CodingUnit", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            int sizeFont = CustomText.DefaultCustomText.Font.Height;
            _imgBlank = new Bitmap(sizeFont, sizeFont);
            _imgTypeProduct = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeProductCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeKeycardTicket = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Keycard", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeKeycardTicketCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Keycard-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeBarcodeTicket = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Barcode", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeBarcodeTicketCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Barcode-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeSwatchTicket = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Swatch", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeSwatchTicketCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Swatch-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeMerchandise = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Merchandise", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeMerchandiseCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Merchandise-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePackage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Package", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePackageCancelled = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Package-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePayment = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Payment", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
        }

        /// <summary>
        /// Rebuilds the table schema from scratch: Reset drops any previous rows, columns and
        /// constraints, then 21 columns are added. Their types are the ones the draw handlers cast
        /// to, for example Status as Int16, Type as Byte, Filtered as Int32 and Amount as Double.
        /// The table from the shift service needs the same types, or those casts fail.
        /// </summary>
        private void InitObjectTable()
        {
            _dataTable.Reset();

            _dataTable.Columns.Add(new DataColumn(_cFilteredColumn, System.Type.GetType("System.Int32")));
            _dataTable.Columns.Add(new DataColumn(_cQtyColumn, System.Type.GetType("System.Int16")));
            _dataTable.Columns.Add(new DataColumn(_cB2BCustomerColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cTransactionIdentifierColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cTransactionLabelColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cTransactionCodeColumn, System.Type.GetType("System.Int32")));
            _dataTable.Columns.Add(new DataColumn(_cInternalRefColumn, System.Type.GetType("System.Double")));
            _dataTable.Columns.Add(new DataColumn(_cIdentifierColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cTicketIdentifierColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cDataCarrierNumberColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cPermissionNumberColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cStatusColumn, System.Type.GetType("System.Int16")));
            _dataTable.Columns.Add(new DataColumn(_cQuantityColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cTypeColumn, System.Type.GetType("System.Byte")));
            _dataTable.Columns.Add(new DataColumn(_cOperationDataColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cSaleStatusColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cPermissionStatusColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cIsCancelableColumn, System.Type.GetType("System.Boolean")));
            _dataTable.Columns.Add(new DataColumn(_cUnitPriceColumn, System.Type.GetType("System.Double")));
            _dataTable.Columns.Add(new DataColumn(_cPriceColumn, System.Type.GetType("System.String")));
            _dataTable.Columns.Add(new DataColumn(_cAmountColumn, System.Type.GetType("System.Double")));
        }

        /// <summary>
        /// Reloads the grid for the current Transaction. The ticket lists collected for massive
        /// cancellation are emptied first, because they belong to the rows being replaced. With a
        /// transaction, the shift service's item table for it replaces _dataTable; with none, the
        /// cleared table stays. UpdateDisplayColumns then rebinds the grid and lays it out.
        /// </summary>
        private void RefreshData()
        {
            // Initialization and load-data mode suspend notifications, index maintenance and
            // constraint checks while the rows are cleared.
            _dataTable.BeginInit();
            _dataTable.BeginLoadData();
            _dataTable.Rows.Clear();

            if (_tickets != null) _tickets.Clear();
            if (_ticketIds != null) _ticketIds.Clear();

            if (this.Transaction != null)
            {
                _dataTable = ShiftServiceManager.MyInstance.GetShiftItems(_currentContext.Login, null, Torvozo.CashDeskApplication.Transaction.TransactionToTransactionView(this.Transaction));
            }
            _dataTable.EndLoadData();
            _dataTable.EndInit();

            UpdateDisplayColumns();
        }


        /// <summary>
        /// Binds the grid to the current table and sets its layout. Columns removed from gridView
        /// are still fields of the data source, so the handlers can read their values by name while
        /// the columns stay hidden. Rows are grouped by TransactionCode, and all groups are
        /// expanded. Finishing sets _updateDisplayIsOk, which lets focus changes drive the
        /// selection.
        /// </summary>
        private void UpdateDisplayColumns()
        {
            grid.DataSource = _dataTable;
            grid.RefreshDataSource();

            GridColumn col;

            // Not visible columns

            // Filtered
            col = gridView.Columns[_cFilteredColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Quantity
            col = gridView.Columns[_cQtyColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // B2BCustomer
            col = gridView.Columns[_cB2BCustomerColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Transaction identifier
            col = gridView.Columns[_cTransactionIdentifierColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Transaction label
            col = gridView.Columns[_cTransactionLabelColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Transaction code
            col = gridView.Columns[_cTransactionCodeColumn];
            // Grouping on TransactionCode splits the rows by transaction in ascending code order.
            // The group summary takes the Max of TransactionLabel and the designer's GroupFormat
            // shows that summary, so a group row displays the label text rather than the code.
            col.GroupIndex = 0;
            col.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
            gridView.GroupSummary[0].FieldName = _cTransactionLabelColumn;
            gridView.GroupSummary[0].DisplayFormat = "{0}";
            gridView.GroupSummary[0].SummaryType = DevExpress.Data.SummaryItemType.Max;

            // Internal reference
            col = gridView.Columns[_cInternalRefColumn];
            col.Width = 0;
            col.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
            col.OptionsColumn.FixedWidth = true;
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Product identifier
            col = gridView.Columns[_cIdentifierColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Ticket identifier
            col = gridView.Columns[_cTicketIdentifierColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Visible columns

            // Status
            col = gridView.Columns[_cStatusColumn];
            // The fixed widths hold one icon (Status 16, Type 20) or a short value (Quantity 55,
            // UnitPrice 70, Price 75). OperationData has no width set and takes the remaining
            // space.
            col.Width = 16;
            col.OptionsColumn.FixedWidth = true;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Quantity
            col = gridView.Columns[_cQuantityColumn];
            col.Width = 55;
            col.OptionsColumn.FixedWidth = true;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Type
            col = gridView.Columns[_cTypeColumn];
            col.Width = 20;
            col.OptionsColumn.FixedWidth = true;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Operation data
            col = gridView.Columns[_cOperationDataColumn];
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Default;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Sale status
            col = gridView.Columns[_cSaleStatusColumn];
            col.Width = 20;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Permission status
            col = gridView.Columns[_cPermissionStatusColumn];
            col.Width = 20;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // IsCancelable
            col = gridView.Columns[_cIsCancelableColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Unit price
            col = gridView.Columns[_cUnitPriceColumn];
            col.Width = 70;
            col.OptionsColumn.FixedWidth = true;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Price
            col = gridView.Columns[_cPriceColumn];
            col.Width = 75;
            col.OptionsColumn.FixedWidth = true;
            col.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far;
            col.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            // Amount
            col = gridView.Columns[_cAmountColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // Data carrier number
            col = gridView.Columns[_cDataCarrierNumberColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            // PermissionNumber
            col = gridView.Columns[_cPermissionNumberColumn];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(col));

            gridView.ExpandAllGroups();
            _updateDisplayIsOk = true;
        }

        /// <summary>
        /// Replaces the pad's actions for the current selection. The actions come from the
        /// transaction, product-operation or ticket service, depending on _levelType, and only when
        /// the selected object can be loaded. Payment operations and failed loads leave the list
        /// null. The actions are indexed by id, and a later duplicate overwrites an earlier one.
        /// The pad is then recomputed as a small pad, its first panel is remembered, and its
        /// buttons are re-evaluated.
        /// </summary>
        private void UpdateTransactionViewPad()
        {
            // Remove old actions
            _actions.Clear();

            // Get the new actions
            TransactionActionView[] actions = null;
            switch (_levelType)
            {
                case LevelTypeEnum.Transaction:
                    if (_selectedTransaction != null)
                    {
                        actions = TransactionServiceManager.MyInstance.GetTransactionActions(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                    }
                    break;
                case LevelTypeEnum.ProductOperation:
                    if (!String.IsNullOrEmpty(_selectedId))
                    {
                        ProductOperationView selectedProductOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, _selectedId);
                        if (selectedProductOperation != null)
                        {
                            actions = ProductOperationServiceManager.MyInstance.GetProductOperationActions(_currentContext.Login, _currentContext.Shift, _selectedTransaction, selectedProductOperation);
                        }
                    }
                    break;
                case LevelTypeEnum.Ticket:
                    if (!String.IsNullOrEmpty(_selectedId))
                    {
                        TicketView selectedTicket = TicketServiceManager.MyInstance.GetTicket(_currentContext.Login, _selectedId);
                        if (selectedTicket != null)
                        {
                            actions = TicketServiceManager.MyInstance.GetTicketActions(_currentContext.Login, _currentContext.Shift, selectedTicket);
                        }
                    }
                    break;
            }
            if (actions != null)
            {
                if (actions.Length != 0)
                {
                    foreach (TransactionActionView action in actions)
                    {
                        _actions[action.Id] = action;
                    }
                }
            }
             
            // With no context or no login, the services login passed on is null.
            HelperClass.ComputesActionPad(_currentContext != null ? (_currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null) : null, HelperClass.ActionPadTypeToComputeEnum.SmallSizeActionPad, actions, ActionPadActionEnum.Default, _transactionViewPad, false);
            _actionPadStartPanel = _transactionViewPad.CurrentPanel;

            HelperClass.UpdateActionPadButtonsGeneric(_currentContext != null ? _currentContext.Login : null, this, _transactionViewPad);
        }

        /// <summary>
        /// Formats an amount in the login's main currency; used for the unit-price cells.
        /// </summary>
        private string AmountToDisplay(decimal amount)
        {
            return CurrencyServiceManager.MyInstance.Format(amount, CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login));
        }

        #endregion

        #region Overriden Methods

        /// <summary>
        /// Sets the edited transaction. Once WorkingObject holds a Transaction, later calls do
        /// nothing. With exactly one bound object, that object itself becomes the working object
        /// and _selectedTransaction is built from it. Otherwise the first bound object is cloned
        /// and _selectedTransaction is not set here. Assigning Transaction reloads the grid before
        /// the pad and the touch-screen support are set up.
        /// </summary>
        protected override void BindProperties()
        {
            if ((WorkingObject == null) || (!(WorkingObject is Transaction)))
            {
                // The objects for binding have been set yet
                if (this.boundObjects.Count == 1)
                {
                    // set of the WorkingObject (no copy of the bound object)
                    WorkingObject = (TorvoZo.Windows.Forms.IStorableObject)this.boundObjects[0];
                    _selectedTransaction = Transaction.TransactionToTransactionView((Transaction)this.WorkingObject);
                }
                else
                {
                    Transaction original = (Transaction)this.boundObjects[0];
                    // set the copy
                    this.WorkingObject = (TorvoZo.Windows.Forms.IStorableObject)original.Clone();
                }
                this.Transaction = (Transaction)this.WorkingObject;

                // fill the action pad dynamically
                UpdateTransactionViewPad();

                TorvoZo.Windows.Forms.ActionPad curActionPad;
                // The pad replaces anything previously in the panel. It is sized to the panel's
                // client area and anchored on all sides, so it follows the panel when it is
                // resized.
                panelActionPad.Controls.Clear();

                curActionPad = _transactionViewPad;
                if (curActionPad != null)
                {
                    panelActionPad.Controls.Add(curActionPad);
                    curActionPad.Size = panelActionPad.ClientSize;
                    curActionPad.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                }
                else
                {
                    panelActionPad.Controls.Add(_defaultEmptyActionPad);
                }
                // Subscribed after the pad is placed; Dispose removes this subscription.
                _transactionViewPad.ButtonClicked += new EventHandler(TransactionViewPad_ButtonClicked);

                // A null right counts as allowed: the grid gets the grid touch pad and the report
                // viewer gets touch support. A false right removes both.
                ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
                if ((touchScreenRight == null) || (touchScreenRight.Value))
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(grid, PresentationLayerHelper.GridPad);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(controlReportViewer);
                }
                else
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(grid);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(controlReportViewer);
                }
            }
        }

        /// <summary>
        /// Always reports that the sheet is shown as a modal dialog.
        /// </summary>
        public override bool ShowAsModalDialog
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether the selected object is read only or not.
        /// </summary>
        public override bool IsReadOnly
        {
            get { return _isReadOnly; }
        }

        /// <summary>
        /// Needs BindProperties to have set _transaction, because its Id is read here. A non-empty
        /// id reloads the transaction view from the service and makes it the selection at the
        /// default Transaction level, so the timer loads the transaction report unless the
        /// preselected row changes the selection. The timer is enabled last, after any
        /// preselection.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (!String.IsNullOrEmpty(_transaction.Id))
            {
                this._selectedTransaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, _transaction.Id);
                this._selectedId = _transaction.Id;
            }
            // The index found by the caller's filters is a row position in the data table and is
            // converted to a grid row handle to preselect a matching ticket row.
            int index = GetTicketIndex();
            if (index > -1)
            {
                int rowHandle = gridView.GetRowHandle(index);
                gridView.SelectRow(rowHandle);
                gridView.FocusedRowHandle = rowHandle;
            }
            this.timerReport.Enabled = true;
        }
        /// <summary>
        /// Paints cells from the row's hidden fields. The Type value is read once (0 when DBNull)
        /// and reused. It picks the icon in the Type column, decides the sign in the Quantity
        /// column, and gives codes 8, 9, 11 and 12 an italic underlined font in the quantity, data
        /// and price columns. Each branch leaves Handled false, so the grid still draws the cell
        /// with the changed value, text and appearance.
        /// </summary>
        private void gridView_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            byte typeValue = 0;
            if (gridView.GetRowCellValue(e.RowHandle, _cTypeColumn) is System.DBNull == false)
            {
                typeValue = (byte)gridView.GetRowCellValue(e.RowHandle, _cTypeColumn);
            }

            // The InternalRef column displays no text.
            if (e.Column == gridView.Columns[_cInternalRefColumn])
            {
                e.Appearance.BeginUpdate();
                e.DisplayText = string.Empty;
                e.Appearance.EndUpdate();
                e.Handled = false;
            }
            else if (e.Column == gridView.Columns[_cStatusColumn])
            {
                if (gridView.GetRowCellValue(e.RowHandle, _cStatusColumn) is System.DBNull == false)
                {
                    short statusValue = (short)gridView.GetRowCellValue(e.RowHandle, _cStatusColumn);

                    e.Appearance.BeginUpdate();

                    e.DisplayText = string.Empty;
                    // Only a positive status shows the print icon; zero or a negative status
                    // leaves the cell blank.
                    if (statusValue > 0)
                    {
                        e.CellValue = _imgStatusPrint;
                    }

                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }
            }
            else if (e.Column == gridView.Columns[_cTypeColumn])
            {
                if (gridView.GetRowCellValue(e.RowHandle, _cTypeColumn) is System.DBNull == false)
                {
                    e.Appearance.BeginUpdate();
                    e.DisplayText = string.Empty;

                    // Codes not listed here leave the cell empty. Code 30 draws no icon but
                    // registers the row's ticket for massive cancellation.
                    if ((typeValue == 0) || (typeValue == 8))
                    {
                        e.CellValue = _imgTypeProduct;
                    } //Product
                    else if ((typeValue == 2) || (typeValue == 3))
                    {
                        e.CellValue = _imgTypePayment;
                    } //Payment
                    else if ((typeValue == 4) || (typeValue == 11))
                    {
                        e.CellValue = _imgTypeProductCancelled;
                    } //Cancelled product
                    else if (typeValue == 20)
                    {
                        e.CellValue = _imgTypeKeycardTicket;
                    } //Keycard
                    else if (typeValue == 21)
                    {
                        e.CellValue = _imgTypeKeycardTicketCancelled;
                    } //Keycard cancelled
                    else if (typeValue == 22)
                    {
                        e.CellValue = _imgTypeBarcodeTicket;
                    } //Barcode ticket
                    else if (typeValue == 23)
                    {
                        e.CellValue = _imgTypeBarcodeTicketCancelled;
                    } //Barcode ticket cancelled
                    else if (typeValue == 24)
                    {
                        e.CellValue = _imgTypeSwatchTicket;
                    } //Swatch ticket
                    else if (typeValue == 25)
                    {
                        e.CellValue = _imgTypeSwatchTicketCancelled;
                    } //Swatch ticket cancelled
                    else if (typeValue == 26)
                    {
                        e.CellValue = _imgTypeMerchandise;
                    } //Merchandise
                    else if (typeValue == 27)
                    {
                        e.CellValue = _imgTypeMerchandiseCancelled;
                    } //Merchandise Cancelled
                    else if (typeValue == 28)
                    {
                        e.CellValue = _imgTypePackage;
                    } //Package
                    else if (typeValue == 29)
                    {
                        e.CellValue = _imgTypePackageCancelled;
                    } //Package Cancelled
                    else if (typeValue == 30)
                    {
                        FillGlobalTicketsList(e);
                    } //Collect cancelable tickets

                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }
            }
            else if ((e.Column == gridView.Columns[_cQuantityColumn]) || (e.Column == gridView.Columns[_cOperationDataColumn]) || (e.Column == gridView.Columns[_cUnitPriceColumn]) || (e.Column == gridView.Columns[_cPriceColumn]))
            {
                // Rows whose Filtered value is non-zero are drawn in MelonYellow in these four
                // columns.
                if (gridView.GetRowCellValue(e.RowHandle, _cFilteredColumn) is System.DBNull == false)
                {
                    e.Appearance.BeginUpdate();
                    if ((int)gridView.GetRowCellValue(e.RowHandle, _cFilteredColumn) != 0)
                    {
                        e.Appearance.ForeColor = TorvoZo.Drawing.Colors.MelonYellow;
                    }
                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }

                if (e.Column == gridView.Columns[_cQuantityColumn])
                {
                    if (!(gridView.GetRowCellValue(e.RowHandle, _cStatusColumn) is System.DBNull) && !(gridView.GetRowCellValue(e.RowHandle, _cAmountColumn) is System.DBNull))
                    {
                        short statusValue = (short)gridView.GetRowCellValue(e.RowHandle, _cStatusColumn);
                        double amountValue = (double)gridView.GetRowCellValue(e.RowHandle, _cAmountColumn);

                        e.Appearance.BeginUpdate();
                        // For status -2 the quantity is displayed without its own sign: for codes
                        // 4, 11, 10 and 12 a minus is added unless the amount is already negative.
                        // Example: Qty -3, Amount 12.5 and code 4 give "-3"; with Amount -12.5
                        // they give "3". Other codes show Qty unchanged. For any other status the
                        // cell keeps its own Quantity text.
                        if (statusValue == -2)
                        {
                            string valueText = Math.Abs((short)gridView.GetRowCellValue(e.RowHandle, _cQtyColumn)).ToString();
                            switch (typeValue)
                            {
                                case 4: // cancelled product
                                case 11:// cancelled product part of a package
                                case 10:
                                case 12:
                                    if (amountValue < 0) e.DisplayText = valueText;
                                    else e.DisplayText = "-" + valueText;
                                    break;
                                default:
                                    e.DisplayText = ((short)gridView.GetRowCellValue(e.RowHandle, _cQtyColumn)).ToString();
                                    break;
                            }
                        }
                    
                        if ((typeValue == 8) || (typeValue == 9) || (typeValue == 11) || (typeValue == 12))
                        {
                            e.Appearance.Font = PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        }
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                }
                else if (e.Column == gridView.Columns[_cUnitPriceColumn])
                {
                    if (!(gridView.GetRowCellValue(e.RowHandle, _cUnitPriceColumn) is System.DBNull))
                    {
                        double priceValue = (double)gridView.GetRowCellValue(e.RowHandle, _cUnitPriceColumn);

                        e.Appearance.BeginUpdate();
                        // The double is turned into text and parsed as a decimal, both using the
                        // current culture, before currency formatting.
                        e.DisplayText = AmountToDisplay(System.Decimal.Parse(priceValue.ToString()));
                        if ((typeValue == 8) || (typeValue == 9) || (typeValue == 11) || (typeValue == 12))
                        {
                            e.Appearance.Font = PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        }
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                }
                else
                {
                    if ((typeValue == 8) || (typeValue == 9) || (typeValue == 11) || (typeValue == 12))
                    {
                        e.Appearance.BeginUpdate();
                        e.Appearance.Font = PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Adds the row's ticket to _tickets when the ticket id, permission number, data carrier
        /// number and cancelable flag are all present, the flag is true, and the id is non-empty
        /// and not yet added. The label joins the carrier and permission numbers, so carrier A12
        /// and permission P7 give "A12 / P7". This runs on every repaint, so _ticketIds keeps
        /// duplicates out.
        /// </summary>
        private void FillGlobalTicketsList(DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            if (gridView.GetRowCellValue(e.RowHandle, _cTicketIdentifierColumn) is System.DBNull == false &&
                gridView.GetRowCellValue(e.RowHandle, _cPermissionNumberColumn) is System.DBNull == false &&
                gridView.GetRowCellValue(e.RowHandle, _cDataCarrierNumberColumn) is System.DBNull == false &&
                gridView.GetRowCellValue(e.RowHandle, _cIsCancelableColumn) is System.DBNull == false)
            {
                string ticketId = (string)gridView.GetRowCellValue(e.RowHandle, _cTicketIdentifierColumn);
                string ticketLabel = (string)gridView.GetRowCellValue(e.RowHandle, _cDataCarrierNumberColumn) + " / " + (string)gridView.GetRowCellValue(e.RowHandle, _cPermissionNumberColumn);
                bool isCancelable = (bool)gridView.GetRowCellValue(e.RowHandle, _cIsCancelableColumn);
                ListItemView ticket = null;
                if (!String.IsNullOrEmpty(ticketId))
                    ticket = new ListItemView(ticketId, ticketLabel);
                if (isCancelable && ticket != null && !_ticketIds.ContainsKey(ticketId))
                {
                    _ticketIds[ticketId] = ticketId;
                    _tickets.Add(ticket);
                }
            }
        }

        /// <summary>
        /// Turns the focused row into the current selection and rebuilds the pad. A group row
        /// selects the transaction itself, and a row with a ticket identifier selects that ticket.
        /// Otherwise the first selected row selects its operation by its Identifier field: a
        /// payment operation for type codes 2 and 3, a product operation for all others. The report
        /// is not loaded here; timerReport_Tick notices the new _selectedId.
        /// </summary>
        private void gridView_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            if (_updateDisplayIsOk)
            {
                if (gridView.FocusedRowHandle != _cWrongSelectedRowIndex)
                {
                    if (gridView.IsGroupRow(gridView.FocusedRowHandle))
                    {
                        _levelType = LevelTypeEnum.Transaction;
                        _selectedId = _selectedTransaction.Id;
                    }
                    else if (!String.IsNullOrEmpty((string)gridView.GetFocusedRowCellValue(_cTicketIdentifierColumn)))
                    {
                        _levelType = LevelTypeEnum.Ticket;
                        _selectedId = (string)gridView.GetFocusedRowCellValue(_cTicketIdentifierColumn);
                    }
                    else if (gridView.GetSelectedRows().Length != 0)
                    {
                        _levelType = LevelTypeEnum.ProductOperation;
                        // Type is cast straight to byte, so this path needs a non-null Type in the
                        // selected row.
                        byte operationType = (byte)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], _cTypeColumn);
                        if ((operationType == 2) || (operationType == 3))
                        {
                            _levelType = LevelTypeEnum.PaymentOperation;
                        }
                        _selectedId = (string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], _cIdentifierColumn);
                    }
                    UpdateTransactionViewPad();
                }
            }
        }

        /// <summary>
        /// Displays only the part of TransactionLabel after the first splitter, so "A #@# Sale 12"
        /// becomes "Sale 12". When the splitter is missing, IndexOf gives -1 and the first four
        /// characters are cut instead.
        /// </summary>
        private void gridView_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            if (e.Column == gridView.Columns[_cTransactionLabelColumn])
            {
                string value = (string)e.Value;
                e.DisplayText = value.Substring(value.IndexOf(_cTransactionSplitter) + _cTransactionSplitter.Length);
            }
        }

        /// <summary>
        /// Loads the report for the current selection into the viewer. Transaction reports are
        /// cached in _openedReports by id and reused; operation, ticket and payment reports are
        /// requested again each time. Nothing happens without a selection. Focus returns to the
        /// grid afterwards, so keyboard navigation continues there.
        /// </summary>
        private void ReportsRefreshing()
        {
            if (!String.IsNullOrEmpty(this._selectedId))
            {
                Cursor = Cursors.WaitCursor;
                switch (this._levelType)
                {
                    case LevelTypeEnum.Transaction:
                        if ((this._selectedTransaction != null) && (!String.IsNullOrEmpty(this._selectedTransaction.Id)))
                        {
                        //otevření reportu transakce
                            if (_openedReports != null && !_openedReports.ContainsKey(this._selectedTransaction.Id))
                            {
                                _openedReports.Add(this._selectedTransaction.Id, TransactionServiceManager.MyInstance.GetTransactionReport(_currentContext.Login, _currentContext.Shift, this._selectedTransaction));
                            }
                            this.controlReportViewer.ReportDocument = _openedReports[this._selectedTransaction.Id];
                        }
                        break;
                    case LevelTypeEnum.ProductOperation:
                        ProductOperationView selectedProductOperationView = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, this._selectedId);
                        if (selectedProductOperationView != null)
                        {
                        //otevření reportu operace
                            controlReportViewer.ReportDocument = ProductOperationServiceManager.MyInstance.GetProductReport(_currentContext.Login, _currentContext.Shift, this._selectedTransaction, selectedProductOperationView);
                        }
                        break;
                    case LevelTypeEnum.Ticket:
                        TicketView selectedTicketView = TicketServiceManager.MyInstance.GetTicket(_currentContext.Login, this._selectedId);
                        if (selectedTicketView != null)
                        {
                        //otevření reportu ticketu
                            controlReportViewer.ReportDocument = TicketServiceManager.MyInstance.GetTicketReport(_currentContext.Login, _currentContext.Shift, this._selectedTransaction, selectedTicketView);
                        }
                        break;
                    case LevelTypeEnum.PaymentOperation:
                        PaymentOperationView selectedPaymentOperationView = PaymentOperationServiceManager.MyInstance.GetPaymentOperation(this._selectedId);
                        if (selectedPaymentOperationView != null)
                        {
                        //otevření reportu pay operace
                            controlReportViewer.ReportDocument = PaymentOperationServiceManager.MyInstance.GetPaymentReport(_currentContext.Login, _currentContext.Shift, this._selectedTransaction, selectedPaymentOperationView);
                        }
                        break;
                }
                Cursor = Cursors.Default;
                grid.Focus();
            }
        }
       
        /// <summary>
        /// Keeps the list/report split proportional on resize. If the user split a 700-wide panel
        /// at 280, the factor is 2.5, so a resize to 800 puts the splitter at 320. Before any move,
        /// the splitter goes to half the width.
        /// </summary>
        private void panelTransactionView_SizeChanged(object sender, EventArgs e)
        {
            if (this._proportionFactor == 0)
                this.splitter.SplitPosition = System.Convert.ToInt32(this.panelTransactionView.Width / 2.0);
            else
                this.splitter.SplitPosition = System.Convert.ToInt32(this.panelTransactionView.Width / this._proportionFactor);
        }

        /// <summary>
        /// Records width divided by split position. A position of 0 is ignored, which keeps the
        /// factor from becoming infinite.
        /// </summary>
        private void splitter_SplitterMoved(object sender, SplitterEventArgs e)
        {
            if (this.splitter.SplitPosition != 0)
                this._proportionFactor = System.Convert.ToDouble(this.panelTransactionView.Width) / System.Convert.ToDouble(this.splitter.SplitPosition);
        }
        /// <summary>
        /// Finds the data-table row to preselect from the caller's filters. A DataCarrierNumber
        /// filter matches the first row whose carrier number starts with the filter text, after a
        /// leading "Barcode-" is replaced by "12-". A PermissionNumber filter needs an exact
        /// string.Compare match. Filters on other columns are ignored. Each filter that matches
        /// overwrites the index, so the last matching filter wins, and -1 means nothing matched.
        /// </summary>
        private int GetTicketIndex()
        {
            int index = -1;
            if ((this._myFilters != null) && (this._myFilters.Length != 0))
            {
                foreach (TorvoZo.Windows.Forms.ColumnFilter item in this._myFilters)
                {
                    switch (item.ColumnName)
                    {
                        case _cDataCarrierNumberColumn:
                            {
                                for (int i = 0; i < this._dataTable.Rows.Count; i++)
                                {
                                    // A DBNull value is read as null and the row is skipped.
                                    var g = this._dataTable.Rows[i][_cDataCarrierNumberColumn] as string;
                                    if (!string.IsNullOrEmpty(g))
                                    {
                                        if (g.StartsWith("Barcode-"))
                                        {
                                            g = g.Replace("Barcode-", "12-");
                                        }
                                        if (g.StartsWith(item.FilterObject.ToString()))
                                        {
                                            index = i;
                                            break;
                                        }
                                    }
                                }
                            }
                            break;
                        case _cPermissionNumberColumn:
                            {
                                for (int i = 0; i < this._dataTable.Rows.Count; i++)
                                {
                                    var r = this._dataTable.Rows[i][_cPermissionNumberColumn] as string;
                                    if (!string.IsNullOrEmpty(r))
                                    {
                                        if ((string.Compare(r, item.FilterObject.ToString())) == 0)
                                        {
                                            index = i;
                                            break;
                                        }
                                    }
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            return index;
        }
        /// <summary>
        /// Time of the last report load, used to space loads at least minNodeSelectionDelay
        /// milliseconds apart.
        /// </summary>
        private DateTime lastNodeSelection = DateTime.Now;
        const int minNodeSelectionDelay = 600;//ms
        /// <summary>
        /// Id whose report is currently displayed; null until the first load.
        /// </summary>
        private string _selectedLevelId = null;
        /// <summary>
        /// Loads a report only when the selection differs from the one last displayed and at least
        /// 600 ms have passed since the last load, so moving quickly through rows does not load
        /// every report. CompareTo against a null _selectedLevelId returns a positive value, so the
        /// first selection qualifies. The timer is stopped during the load and the load time is
        /// taken after it, so the gap counts from the end of the load.
        /// </summary>
        private void timerReport_Tick(object sender, EventArgs e)
        {
            if (!String.IsNullOrEmpty(_selectedId) && (this._selectedId.CompareTo(this._selectedLevelId) != 0) && lastNodeSelection.AddMilliseconds(minNodeSelectionDelay) < System.DateTime.Now)
            {
                this.timerReport.Stop();
                this._selectedLevelId = this._selectedId;
                ReportsRefreshing();
                lastNodeSelection = System.DateTime.Now;
                this.timerReport.Start();
            }
        }
        #region Detail Report edit
        /// <summary>
        /// Resolves a clicked report link with the service that matches the current level and hands
        /// the resulting document back in e.NewReportDocument. With no selection the event is left
        /// unchanged.
        /// </summary>
        private void controlReportViewer_HyperLinkClick(object sender, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e)
        {
            // Editace reportu
            if (!String.IsNullOrEmpty(this._selectedId))
            {
                switch (this._levelType)
                {
                    case LevelTypeEnum.Transaction:
                        e.NewReportDocument = TransactionServiceManager.MyInstance.GetLinkedReportDocument(_currentContext.Login, _currentContext.Shift, e);
                        break;
                    case LevelTypeEnum.ProductOperation:
                        e.NewReportDocument = ProductOperationServiceManager.MyInstance.GetLinkedReportDocument(_currentContext.Login, _currentContext.Shift, e);
                        break;
                    case LevelTypeEnum.PaymentOperation:
                        e.NewReportDocument = PaymentOperationServiceManager.MyInstance.GetLinkedReportDocument(_currentContext.Login, _currentContext.Shift, e);
                        break;
                    case LevelTypeEnum.Ticket:
                        e.NewReportDocument = TicketServiceManager.MyInstance.GetLinkedReportDocument(_currentContext.Login, _currentContext.Shift, e);
                        break;
                }
            }
        }
        #endregion
        #endregion

        #region Clean-Up 

        /// <summary>
        /// Releases what this control owns. Touch-screen support is removed before the components
        /// and the base control are disposed. The icons, grid view, action pad (after its click
        /// handler is unhooked), window-manager subscription, cached transaction reports and report
        /// viewer follow. This part runs whether disposing is true or false, and errors while
        /// clearing or disposing the viewer are swallowed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            TorvoZo.Windows.Forms.TouchScreenExtension.Remove(grid);
            TorvoZo.Windows.Forms.TouchScreenExtension.Remove(controlReportViewer);

            if (disposing && (components != null))
                components.Dispose();

            base.Dispose(disposing);

            if (_imgBlank != null)
            {
                _imgBlank.Dispose();
                _imgBlank = null;
            }
            if (_imgStatusPrint != null)
            {
                _imgStatusPrint.Dispose();
                _imgStatusPrint = null;
            }
            if (_imgTypeProduct != null)
            {
                _imgTypeProduct.Dispose();
                _imgTypeProduct = null;
            }
            if (_imgTypeProductCancelled != null)
            {
                _imgTypeProductCancelled.Dispose();
                _imgTypeProductCancelled = null;
            }
            if (_imgTypeKeycardTicket != null)
            {
                _imgTypeKeycardTicket.Dispose();
                _imgTypeKeycardTicket = null;
            }
            if (_imgTypeKeycardTicketCancelled != null)
            {
                _imgTypeKeycardTicketCancelled.Dispose();
                _imgTypeKeycardTicketCancelled = null;
            }
            if (_imgTypeBarcodeTicket != null)
            {
                _imgTypeBarcodeTicket.Dispose();
                _imgTypeBarcodeTicket = null;
            }
            if (_imgTypeBarcodeTicketCancelled != null)
            {
                _imgTypeBarcodeTicketCancelled.Dispose();
                _imgTypeBarcodeTicketCancelled = null;
            }
            if (_imgTypeSwatchTicket != null)
            {
                _imgTypeSwatchTicket.Dispose();
                _imgTypeSwatchTicket = null;
            }
            if (_imgTypeSwatchTicketCancelled != null)
            {
                _imgTypeSwatchTicketCancelled.Dispose();
                _imgTypeSwatchTicketCancelled = null;
            }
            if (_imgTypeMerchandise != null)
            {
                _imgTypeMerchandise.Dispose();
                _imgTypeMerchandise = null;
            }
            if (_imgTypeMerchandiseCancelled != null)
            {
                _imgTypeMerchandiseCancelled.Dispose();
                _imgTypeMerchandiseCancelled = null;
            }
            if (_imgTypePackage != null)
            {
                _imgTypePackage.Dispose();
                _imgTypePackage = null;
            }
            if (_imgTypePackageCancelled != null)
            {
                _imgTypePackageCancelled.Dispose();
                _imgTypePackageCancelled = null;
            }
            if (_imgTypePayment != null)
            {
                _imgTypePayment.Dispose();
                _imgTypePayment = null;
            }
            if (gridView != null)
            {
                gridView.Dispose();
                gridView = null;
            }
            if (_transactionViewPad != null)
            {
                _transactionViewPad.ButtonClicked -= new EventHandler(TransactionViewPad_ButtonClicked);
                _transactionViewPad.Dispose();
                _transactionViewPad = null;
            }

            // Assigning null through the property removes the TransactionWasClosed subscription.
            if (this.CashDeskWindowManager != null)
            {
                this.CashDeskWindowManager = null;
            }
            if (_openedReports.Count > 0)
            {
                // Cached reports are closed before they are disposed, and the dictionary is
                // emptied so a second Dispose does not touch them again.
                foreach (Crystal.ReportDocument doc in _openedReports.Values)
                {
                    doc.Close();
                    doc.Dispose();
                }
                _openedReports.Clear();
            }
            // The viewer is cleared and disposed only when it still holds a document.
            if (controlReportViewer.ReportDocument != null)
            {
                try
                {
                    controlReportViewer.ReportDocument = null;
                }
                catch (Exception) { }
                try
                {
                    controlReportViewer.Dispose();
                }
                catch (Exception)
                { }
            }
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #region Definition of VS components

        /// <summary>
        /// Grid bound to _dataTable. gridView is its only view and raises the draw, focus and
        /// display-text events handled above.
        /// </summary>
        private TorvoZo.Windows.Forms.Grid grid;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView;
        private System.Windows.Forms.Panel panelActionPad;
        /// <summary>
        /// The designer's pad inside panelActionPad; BindProperties clears the panel and puts
        /// _transactionViewPad there instead.
        /// </summary>
        private TorvoZo.Windows.Forms.ActionPad actionPad;
        /// <summary>
        /// Holds the list on the left (panelRight), the splitter and the report area (panelFill).
        /// Its width and the split position give the proportion kept in _proportionFactor.
        /// </summary>
        private System.Windows.Forms.Panel panelTransactionView;
        private TorvoZo.Windows.Forms.Splitter splitter;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelGridView;
        private System.Windows.Forms.Panel panelFill;
        /// <summary>
        /// Viewer for the report chosen by ReportsRefreshing; its link clicks go to
        /// controlReportViewer_HyperLinkClick.
        /// </summary>
        private TorvoZo.Windows.Forms.ReportViewerControl controlReportViewer;
        /// <summary>
        /// Created hidden in InitializeComponent, with treeViewItemImageList as its image list.
        /// </summary>
        private System.Windows.Forms.TreeView treeViewItems;
        private System.Windows.Forms.ImageList treeViewItemImageList;
        /// <summary>
        /// Ticks every 600 ms once OnLoad enables it; timerReport_Tick uses each tick to load the
        /// report for a changed selection.
        /// </summary>
        private System.Windows.Forms.Timer timerReport;

        #endregion


        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertySheetTransaction));

            this.grid = new TorvoZo.Windows.Forms.Grid();
            this.gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.panelActionPad = new System.Windows.Forms.Panel();
            this.actionPad = new TorvoZo.Windows.Forms.ActionPad();
            this.panelTransactionView = new System.Windows.Forms.Panel();
            this.panelFill = new System.Windows.Forms.Panel();
            this.controlReportViewer = new TorvoZo.Windows.Forms.ReportViewerControl();
            this.treeViewItems = new System.Windows.Forms.TreeView();
            this.treeViewItemImageList = new System.Windows.Forms.ImageList(this.components);
            this.splitter = new TorvoZo.Windows.Forms.Splitter();
            this.panelRight = new System.Windows.Forms.Panel();
            this.panelGridView = new System.Windows.Forms.Panel();
            this.timerReport = new System.Windows.Forms.Timer(this.components);
            this.panelUserControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            this.panelActionPad.SuspendLayout();
            this.panelTransactionView.SuspendLayout();
            this.panelFill.SuspendLayout();
            this.panelRight.SuspendLayout();
            this.panelGridView.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.panelTransactionView);
            this.panelUserControl.Controls.Add(this.panelActionPad);
            this.panelUserControl.Location = new System.Drawing.Point(0, 34);
            this.panelUserControl.Size = new System.Drawing.Size(727, 506);
            this.panelUserControl.TabIndex = 0;
            // 
            // grid
            // 
            this.grid.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | 
                            System.Windows.Forms.AnchorStyles.Right;
            this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.TopLeft;
            this.grid.EmbeddedNavigator.Name = "";
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.MainView = this.gridView;
            this.grid.Name = "grid";
            this.grid.Size = new System.Drawing.Size(279, 326);
            this.grid.TabIndex = 0;
            this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
            // 
            // gridView
            // 
            this.gridView.ActiveFilterEnabled = false;
            this.gridView.Appearance.Empty.BackColor = System.Drawing.Color.White;
            this.gridView.Appearance.Empty.Options.UseBackColor = true;
            this.gridView.Appearance.HorzLine.BorderColor = System.Drawing.Color.Black;
            this.gridView.Appearance.HorzLine.Options.UseBorderColor = true;
            this.gridView.Appearance.Row.BackColor = System.Drawing.Color.Transparent;
            this.gridView.Appearance.Row.BorderColor = System.Drawing.Color.Black;
            this.gridView.Appearance.Row.Options.UseBackColor = true;
            this.gridView.Appearance.Row.Options.UseBorderColor = true;
            this.gridView.Appearance.RowSeparator.BorderColor = System.Drawing.Color.Black;
            this.gridView.Appearance.RowSeparator.Options.UseBorderColor = true;
            this.gridView.Appearance.VertLine.BorderColor = System.Drawing.Color.Black;
            this.gridView.Appearance.VertLine.Options.UseBorderColor = true;
            this.gridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.CellFocus;
            this.gridView.GridControl = this.grid;
            this.gridView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.Hidden;
            this.gridView.GroupFormat = "{2}";
            this.gridView.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Custom, "", null, "{0}")});
            this.gridView.Name = "gridView";
            this.gridView.OptionsBehavior.Editable = false;
            this.gridView.OptionsCustomization.AllowColumnMoving = false;
            this.gridView.OptionsCustomization.AllowColumnResizing = false;
            this.gridView.OptionsCustomization.AllowFilter = false;
            this.gridView.OptionsCustomization.AllowSort = false;
            this.gridView.OptionsPrint.UsePrintStyles = true;
            this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView.OptionsSelection.EnableAppearanceHideSelection = false;
            this.gridView.OptionsSelection.UseIndicatorForSelection = false;
            this.gridView.OptionsView.RowAutoHeight = true;
            this.gridView.OptionsView.ShowColumnHeaders = false;
            this.gridView.OptionsView.ShowDetailButtons = false;
            this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            this.gridView.OptionsView.ShowGroupPanel = false;
            this.gridView.OptionsView.ShowIndicator = false;
            this.gridView.PaintStyleName = "WindowsXP";
            this.gridView.ScrollStyle = DevExpress.XtraGrid.Views.Grid.ScrollStyleFlags.LiveVertScroll;
            this.gridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView_CustomDrawCell);
            this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
            this.gridView.CustomColumnDisplayText += new DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler(this.gridView_CustomColumnDisplayText);
            // 
            // panelActionPad
            // 
            this.panelActionPad.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                                        | System.Windows.Forms.AnchorStyles.Right));
            this.panelActionPad.Controls.Add(this.actionPad);
            this.panelActionPad.Location = new System.Drawing.Point(8, 344);
            this.panelActionPad.Name = "panelActionPad";
            this.panelActionPad.Size = new System.Drawing.Size(711, 152);
            this.panelActionPad.TabIndex = 14;
            // 
            // actionPad
            // 
            this.actionPad.BackColor = System.Drawing.Color.Transparent;
            this.actionPad.CutHorizontal = 11;
            this.actionPad.CutVertical = 11;
            this.actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionPad.FileName = "";
            this.actionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.actionPad.Location = new System.Drawing.Point(0, 0);
            this.actionPad.Margin = 8;
            this.actionPad.Name = "actionPad";
            this.actionPad.Size = new System.Drawing.Size(711, 152);
            this.actionPad.TabIndex = 0;
            // 
            // panelTransactionView
            // 
            this.panelTransactionView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                                            | System.Windows.Forms.AnchorStyles.Left)| System.Windows.Forms.AnchorStyles.Right)));
            this.panelTransactionView.Controls.Add(this.panelFill);
            this.panelTransactionView.Controls.Add(this.splitter);
            this.panelTransactionView.Controls.Add(this.panelRight);
            this.panelTransactionView.Location = new System.Drawing.Point(8, 6);
            this.panelTransactionView.Name = "panelTransactionView";
            this.panelTransactionView.Size = new System.Drawing.Size(711, 332);
            this.panelTransactionView.TabIndex = 25;
            this.panelTransactionView.SizeChanged += new System.EventHandler(this.panelTransactionView_SizeChanged);
            // 
            // panelFill
            // 
            this.panelFill.Controls.Add(this.controlReportViewer);
            this.panelFill.Controls.Add(this.treeViewItems);
            this.panelFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFill.Location = new System.Drawing.Point(286, 0);
            this.panelFill.Name = "panelFill";
            this.panelFill.Size = new System.Drawing.Size(425, 332);
            this.panelFill.TabIndex = 2;
            // 
            // controlReportViewer
            // 
            this.controlReportViewer.Cursor = System.Windows.Forms.Cursors.Default;
            this.controlReportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.controlReportViewer.Location = new System.Drawing.Point(0, 0);
            this.controlReportViewer.Name = "controlReportViewer";
            this.controlReportViewer.ReportDocument = null;
            this.controlReportViewer.Size = new System.Drawing.Size(425, 332);
            this.controlReportViewer.TabIndex = 3;
            this.controlReportViewer.HyperLinkClick += new System.EventHandler<TorvoZo.Windows.Forms.HyperLinkClickEventArgs>(this.controlReportViewer_HyperLinkClick);
            // 
            // treeViewItems
            // 
            this.treeViewItems.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                    | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.treeViewItems.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.treeViewItems.ImageIndex = 0;
            this.treeViewItems.ImageList = this.treeViewItemImageList;
            this.treeViewItems.Location = new System.Drawing.Point(6, 0);
            this.treeViewItems.Name = "treeViewItems";
            this.treeViewItems.SelectedImageIndex = 0;
            this.treeViewItems.Size = new System.Drawing.Size(280, 305);
            this.treeViewItems.TabIndex = 27;
            this.treeViewItems.Visible = false;
            // 
            // treeViewItemImageList
            // 
            this.treeViewItemImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.treeViewItemImageList.ImageSize = new System.Drawing.Size(16, 16);
            this.treeViewItemImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // splitter
            // 
            this.splitter.BackgroundImage = ((System.Drawing.Image) (resources.GetObject("splitter.BackgroundImage")));
            this.splitter.ImageHorizontalDown = ((System.Drawing.Image) (resources.GetObject("splitter.ImageHorizontalDown")));
            this.splitter.ImageHorizontalUp = ((System.Drawing.Image) (resources.GetObject("splitter.ImageHorizontalUp")));
            this.splitter.ImageVerticalLeft = ((System.Drawing.Image) (resources.GetObject("splitter.ImageVerticalLeft")));
            this.splitter.ImageVerticalRight = ((System.Drawing.Image) (resources.GetObject("splitter.ImageVerticalRight")));
            this.splitter.Location = new System.Drawing.Point(281, 0);
            this.splitter.MinExtra = 0;
            this.splitter.MinSize = 0;
            this.splitter.Name = "splitter";
            this.splitter.ShadowColor = System.Drawing.Color.FromArgb(((byte) (38)), ((byte) (45)), ((byte) (52)));
            this.splitter.Size = new System.Drawing.Size(5, 332);
            this.splitter.TabIndex = 16;
            this.splitter.TabStop = false;
            this.splitter.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitter_SplitterMoved);
            // 
            // panelRight
            // 
            this.panelRight.Controls.Add(this.panelGridView);
            this.panelRight.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelRight.Location = new System.Drawing.Point(0, 0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(281, 332);
            this.panelRight.TabIndex = 1;
            // 
            // panelGridView
            // 
            this.panelGridView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                    | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.panelGridView.BackColor = System.Drawing.Color.White;
            this.panelGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelGridView.Controls.Add(this.grid);
            this.panelGridView.Location = new System.Drawing.Point(0, 0);
            this.panelGridView.Name = "panelGridView";
            this.panelGridView.Size = new System.Drawing.Size(281, 332);
            this.panelGridView.TabIndex = 3;
            // 
            // timerReport
            // 
            this.timerReport.Interval = 600;
            this.timerReport.Tick += new System.EventHandler(this.timerReport_Tick);

            // 
            // PropertySheetTransaction
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Name = "PropertySheetTransaction";
            this.NextEnabled = true;
            this.PreviousEnabled = true;
            this.Size = new System.Drawing.Size(727, 540);
            this.panelUserControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            this.panelActionPad.ResumeLayout(false);
            this.panelTransactionView.ResumeLayout(false);
            this.panelFill.ResumeLayout(false);
            this.panelRight.ResumeLayout(false);
            this.panelGridView.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

    }
}
